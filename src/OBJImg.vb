' Implements an image element for a page editor: it holds a picture taken from a file or built
' from color masks, draws it on the design surface with optional border, rounded corners and drop
' shadow, and stores its settings through Load and Save in one fixed line order. On export it
' writes CSS rules, the HTML img markup and a script line, and in mobile mode it can copy and
' shrink the picture file first. Init must run before the other members, because it binds
' m_objectwrp and m_kernel, which most of them use, and because it fills imgOutputSizes, which
' happens only in mobile mode. m_bmp is the shared picture: Filename, Load and ReGenerate replace
' it, while Draw, the fit helpers and the export methods read its size. When isjQueryMobileVersion
' is true, sizing follows m_imageSizing rather than m_keepratio in drawing, saving, anchoring and
' export.
Imports KernelManageObject
Imports LMHypKernelWrp10
Imports LMUtilRes10
Imports LMScriptParserPrj10
Imports LMWebCreatorKernelRes10

Partial Public Class OBJImg
    Inherits CLMManageObject

    ''' <summary>
    ''' Kernel obtained from the wrapper in Init. Nearly every path, and above all the mode test
    ''' isjQueryMobileVersion, goes through it, so members that use it cannot run before Init.
    ''' </summary>
    Private m_kernel As CLMKernel
    ''' <summary>
    ''' Property object handed out by GetPropertyClass. Init builds it around the wrapper and this
    ''' instance.
    ''' </summary>
    Public m_netcomclass As ImgPropertyClass
    ''' <summary>
    ''' Helper that ResizeImageFileForHTML uses to compare the bytes of the source file with an
    ''' earlier exported copy.
    ''' </summary>
    Public m_vbh As New VBHelpers

    ''' <summary>
    ''' Absolute path of the picture, or empty when there is none. Load maps a saved "NULL" to
    ''' empty. Setting the Filename property also clears the masks and reloads m_bmp. Load, CopyFrom
    ''' and ApplyPropertyBagToObject assign this field directly and leave the bitmap alone.
    ''' </summary>
    Public m_filename As String = ""
    ''' <summary>
    ''' 1 fits the picture inside the box while keeping its proportions, and 0 stretches it. Draw
    ''' tests the value as a Boolean, so any nonzero value keeps the ratio there. GetBmpBestFitRect
    ''' and SizeChange test against 0 and 1 exactly.
    ''' </summary>
    Public m_keepratio As Integer = 1
    ''' <summary>
    ''' Declared with bound -1, so it starts as an empty array and Count is 0. ReGenerate builds the
    ''' picture from the masks only while m_filename is empty.
    ''' </summary>
    Public m_masks(-1) As CMask
    ''' <summary>
    ''' Source passed with the masks to ApplyMaskColor. A value containing "Value:" is kept verbatim
    ''' by Load and Save instead of being turned into a file path.
    ''' </summary>
    Public m_srcfilename As String = ""

    ''' <summary>
    ''' 0 means no border. Values 1 to 8 choose solid, dotted, dashed, double, groove, ridge, inset
    ''' and outset, both in Draw2 and in the CSS that ExportCSSObject writes.
    ''' </summary>
    Public m_border_style As Integer = 0
    Public m_border_thickness As Integer = 1
    ''' <summary>
    ''' Palette color name. Draw2 and ExportCSSObject resolve it through FindColorInPalette into RGB
    ''' values and an alpha fraction.
    ''' </summary>
    Public m_border_color As String = "ARGB:FF000000"
    Public m_border_radius_check As Boolean = False
    ''' <summary>
    ''' Used only while m_border_radius_check is True, both on the design surface and in the
    ''' exported CSS.
    ''' </summary>
    Public m_border_radius As Integer = 10
    Public m_shadow_check As Boolean = False
    ''' <summary>
    ''' The shadow offsets in pixels. While the shadow is on, Draw and ExportCSSObject also subtract
    ''' them from the image size, so the shadow shows to the right and below.
    ''' </summary>
    Public m_shadow_horizontal As Integer = 10
    Public m_shadow_vertical As Integer = 10
    Public m_shadow_blur As Integer = 5
    ''' <summary>
    ''' Save writes all four ARGB components and Load reads them back. The exported box-shadow uses
    ''' only R, G and B, with a fixed alpha of 0.5.
    ''' </summary>
    Public m_shadowcolor As System.Drawing.Color = System.Drawing.Color.FromArgb(128, 0, 0, 0)
    ''' <summary>
    ''' When True, Save makes sure the OnClick script calls PopUp, and the export writes the popup
    ''' div, its CSS and its PopUp function.
    ''' </summary>
    Public m_expandonclick As Boolean = False
    ''' <summary>
    ''' Popup size in pixels. Zero or less counts as unset: ExportCSSObject then derives it by
    ''' fitting the picture into 800x800.
    ''' </summary>
    Public m_PopupW As Integer = 0
    Public m_PopupH As Integer = 0

    ''' <summary>
    ''' Quality level used by ResizeImageFileForHTML for the mobile export copy. ORIGINAL leaves the
    ''' copy unscaled. Save stores the enum name, which Load parses back.
    ''' </summary>
    Public m_imgOutputSize As IMAGE_OUTPUT_SIZE = IMAGE_OUTPUT_SIZE.MEDIUM_QUALITY

    ''' <summary>
    ''' GenerateSmallerImage picks its target among 7 steps of BASESIZE_WIDTH (240 to 1680 px). It
    ''' names the result with SIZE_STRING followed by the step number.
    ''' </summary>
    Private Const NumberOfResize As Integer = 7
    ''' <summary>
    ''' Besides serving as the resize step, this is also the default design width outside mobile
    ''' mode (GetDefaultWH).
    ''' </summary>
    Private Const BASESIZE_WIDTH As Integer = 240
    Private Const SIZE_STRING As String = "_LMResized_"
    ''' <summary>
    ''' Maps each quality level to a target diagonal in pixels. It stays empty outside mobile mode,
    ''' so there the ContainsKey test in ResizeImageFileForHTML prevents any downscaling.
    ''' </summary>
    Private imgOutputSizes As New Dictionary(Of IMAGE_OUTPUT_SIZE, Integer)
    ''' <summary>
    ''' The picture files that GenerateSmallerImage and ResizeImageFileForHTML may resize.
    ''' </summary>
    Private validExtensions As New List(Of String) From {".jpg", ".jpeg", ".png", ".gif", ".bmp", ".tif", ".tiff"}

    ''' <summary>
    ''' Mobile sizing mode. The Filename setter switches it to MAXWIDTH whenever a file is set in
    ''' mobile mode. Load and Save put it in the slot that holds m_keepratio in desktop mode.
    ''' </summary>
    Public m_imageSizing As IMAGE_SIZING = IMAGE_SIZING.BESTFIT

    ''' <summary>
    ''' Parser used by ExpandPopupSyncroJavascript to read and rewrite the actions of the element's
    ''' OnClick function in the kernel script.
    ''' </summary>
    Private m_scriptparser As CLMScriptParser10 = New CLMScriptParser10Class()

    Sub New()
        ' Resource set of this assembly. Init reads the placeholder thumbnail bitmap from it.
        m_ResMan = New Resources.ResourceManager("LMImg.strings", Me.GetType().Assembly())
    End Sub

    ''' <summary>
    ''' The wrapper has to be stored before anything else, because m_objectwrp is only a cast of
    ''' m_privateobjectwrp and the kernel is fetched through it.
    ''' </summary>
    Public Overrides Sub Init(ByVal objet As System.Object)

        m_privateobjectwrp = objet
        m_objectwrp.GetKernel(m_kernel)
        ' Built after the wrapper is stored, since it receives m_objectwrp.
        m_netcomclass = New ImgPropertyClass(m_objectwrp, Me)
        m_objectwrp.IsCanBeParent = False

        ' Placeholder drawn by Draw and DrawThumbnail while m_bmp is not active. Magenta pixels
        ' become transparent.
        m_bmpThumbnail = CType(m_ResMan.GetObject("ImageThumbnail"), Bitmap)
        m_bmpThumbnail.MakeTransparent(Color.Magenta)

        SupportsAlternate = True
        SupportsApparition = True
        SupportsFrame = True

        ' Mobile defaults: the element may hold children, floats, and stretches by default
        ' (m_keepratio 0). It has 3 px vertical margins and no horizontal ones. IsChildsAlign 2
        ' also makes ExportCSSObject add text-align: center.
        If (m_kernel.isjQueryMobileVersion()) Then
            m_objectwrp.IsCanBeParent = True
            m_objectwrp.floating = 1
            m_objectwrp.IsChildsAlign = 2
            m_keepratio = 0
            m_objectwrp.margin_top = 3
            m_objectwrp.margin_bottom = 3
            m_objectwrp.margin_left = 0
            m_objectwrp.margin_right = 0
            m_objectwrp.IsFullWidth = 0
            ' -1 is the VB value of True, so both toolbars are switched on.
            m_objectwrp.NeedContentAlignmentToolbar = CType(-1, LMHypKernelWrp10.CONSTLM.EN_BOOLEAN)
            m_objectwrp.NeedPaddingToolbar = CType(-1, LMHypKernelWrp10.CONSTLM.EN_BOOLEAN)


            ' Target diagonals for the export copy. For example, MEDIUM_QUALITY scales a larger
            ' picture down until its diagonal is about 1024 px.
            imgOutputSizes.Add(IMAGE_OUTPUT_SIZE.HIGH_QUALITY, 2048)
            imgOutputSizes.Add(IMAGE_OUTPUT_SIZE.MEDIUM_QUALITY, 1024)
            imgOutputSizes.Add(IMAGE_OUTPUT_SIZE.LOW_QUALITY, 640)
        End If

    End Sub

    Public Overrides ReadOnly Property ObjectName() As String
        Get

            ' Without a wrapper, which is the case before Init, the name is empty rather than an
            ' exception.
            If m_objectwrp Is Nothing Then
                Return ""
            End If

            Return m_objectwrp.objectname

        End Get
    End Property

    Public ReadOnly Property m_objectwrp() As LMHypKernelWrp10.CLMObject
        Get
            ' Plain cast of the stored wrapper. It returns Nothing until Init has stored one.
            Return CType(m_privateobjectwrp, LMHypKernelWrp10.CLMObject)
        End Get
    End Property

    ''' <summary>
    ''' Reloads or rebuilds the picture when the element is activated and no bitmap is loaded. No
    ''' value is assigned, so the function returns the default False.
    ''' </summary>
    Public Overrides Function OnActivated() As Boolean

        If m_bmp.Active() = False Then
            ReGenerate()
        End If

    End Function

    Public Property Filename() As String
        Get
            Return m_filename
        End Get
        Set(ByVal Value As String)
            Dim w As Integer, h As Integer, l As Integer, t As Integer, r As Integer, b As Integer
            Dim c As CLMObject

            ' Setting a file clears the masks and the mask source, so a file picture and a mask
            ' picture never coexist after this setter.
            m_masks = New CMask() {}
            m_srcfilename = ""
            m_filename = Value
            m_bmp = New CBmp(m_filename)

            ' In mobile mode, a new file resizes the wrapper from the picture and from the
            ' parent's inner area, then lets the kernel re-lay out.
            If m_kernel.isjQueryMobileVersion() And m_filename <> "" Then
                m_imageSizing = IMAGE_SIZING.MAXWIDTH
                w = m_bmp.Width
                h = m_bmp.Height

                c = m_objectwrp.GetParentObject()
                ' GetPadding fills top, right, bottom and left in that order. The inner size is
                ' the parent's size minus those paddings.
                c.GetPadding(t, r, b, l)

                Dim lParentWidthWithoutPadding As Integer = c.w - r - l
                Dim lParentHeightWithoutPadding As Integer = c.h - t - b
                ' A picture reporting 0x0 falls back to the default or current wrapper size from
                ' GetDefaultWH.
                If w = 0 And h = 0 Then
                    GetDefaultWH(w, h)
                End If

                ' Nested inside another image element whose inner area is at least 20x20, the
                ' element takes half of that area and may not hold children. Example: a 300x200
                ' parent with 10 px padding all round has an inner area of 280x180, so the child
                ' becomes 140x90.
                If c.dllname = "LMIMG.DLL" AndAlso lParentWidthWithoutPadding >= 20 AndAlso lParentHeightWithoutPadding >= 20 Then
                    ''into colloblocker modele
                    m_objectwrp.IsFullWidth = False
                    m_objectwrp.IsCanBeParent = False

                    w = CInt(lParentWidthWithoutPadding / 2)
                    h = CInt(lParentHeightWithoutPadding / 2)
                Else
                    ''normal case
                    If w > lParentWidthWithoutPadding Then
                        m_objectwrp.IsFullWidth = True
                    Else
                        m_objectwrp.IsFullWidth = 0
                    End If
                End If

                m_objectwrp.w = w
                m_objectwrp.h = h

                ' The kernel is told about the new size. Floating boxes are re-placed only for
                ' floating elements.
                m_kernel.ReflectSizeChange(m_objectwrp.objectname)

                If m_objectwrp.floating <> 0 Then
                    m_kernel.PlaceFloatingBoxs()
                End If

            End If

            Dim rect As Rectangle

            ' The popup size comes from the picture. A picture over 1000 px on either side is
            ' fitted into 800x800, so 1600x1200 gives 800x600. GetBmpBestFitRect returns the full
            ' 800x800 when m_keepratio is 0.
            If (m_bmp.Width > 1000) Or (m_bmp.Height > 1000) Then

                GetBmpBestFitRect(800, 800, rect)
                m_PopupW = rect.Width
                m_PopupH = rect.Height
            Else
                m_PopupW = m_bmp.Width
                m_PopupH = m_bmp.Height
            End If

        End Set
    End Property

    ''' <summary>
    ''' Reads the lines in the order Save writes them. Any exception makes Load return False, and
    ''' fields read up to that point keep their new values.
    ''' </summary>
    Public Overrides Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean

        Try
            Dim s As String
            Dim sv() As String
            fio.LoadStringW(m_filename)
            ' "NULL" marks a missing file. Any other value is made absolute and checked through
            ' the kernel's CheckFile.
            If m_filename = "NULL" Then
                m_filename = ""
            Else
                m_filename = m_kernel.FileToAbsolutePath(m_filename)
                m_kernel.CheckFile(m_filename, -1, 0, m_kernel.GetCurrentPageFilename(), ObjectName, "IMAGE:Load - filename not found")
            End If

            ' A local name containing "_gen_" is the kind of file GetImageFilenameForHTML writes
            ' for mask pictures. It is deleted, errors ignored, and it is not kept as the source
            ' file.
            If m_filename.IndexOf("_gen_") >= 0 And m_filename.IndexOf("http:") < 0 Then
                Try

                    IO.File.Delete(m_filename)
                Catch ex As Exception

                End Try

                m_filename = ""

            End If
            fio.LoadStringW(s)
            ' The second line holds space-separated fields. When the first field is True or False,
            ' as Save writes it, the line also carries the sizing mode and the popup size, for
            ' example "True 1 640 480". Otherwise only the second field is read, and
            ' expand-on-click is off.
            sv = s.Split(New Char() {" "c})
            If sv(0).ToLower() = "true" Or sv(0).ToLower() = "false" Then
                m_expandonclick = CBool(sv(0))
                If m_kernel.isjQueryMobileVersion() Then
                    ' The same field holds the IMAGE_SIZING value in mobile mode and m_keepratio
                    ' in desktop mode, matching what Save wrote in that mode.
                    m_imageSizing = CInt(sv(1))
                Else
                    m_keepratio = CInt(sv(1))
                End If
                m_PopupW = CInt(sv(2))
                m_PopupH = CInt(sv(3))
            Else
                If m_kernel.isjQueryMobileVersion() Then
                    m_imageSizing = CInt(sv(1))
                Else
                    m_keepratio = CInt(sv(1))
                End If

                m_expandonclick = False
            End If

            ' Four lines that carry no data for this element. They are read and discarded to stay
            ' in step with the placeholders Save writes.
            fio.LoadStringW(s)          'text color
            fio.LoadStringW(s)          'overmode
            fio.LoadStringW(s)          'udfchar
            fio.LoadStringW(s)          'udfcharset

            If (m_kernel.GetCurPageVersion() >= m_kernel.VersionStringToDouble("6.0.0.2")) Then
                Dim i As Integer
                fio.LoadStringW(s)              '' nombre de masque
                Dim nMask As Integer = CInt(s)

                ' With a count of 0, ReDim gives an empty array (upper bound -1) and the loop does
                ' not run.
                ReDim m_masks(nMask - 1)
                For i = 0 To nMask - 1
                    m_masks(i) = New CMask()
                    With m_masks(i)
                        fio.LoadStringW(.filename)
                        .filename = m_kernel.FileToAbsolutePath(.filename)
                        m_kernel.CheckFile(.filename, -1, 0, m_kernel.GetCurrentPageFilename(), ObjectName, "IMAGE:Load - mask.filename not found")
                        fio.LoadStringW(.maskcolor.name)
                    End With
                Next i

                If nMask > 0 Then
                    '' src
                    fio.LoadStringW(m_srcfilename)

                    ' A "Value:" source is kept exactly as read. Any other source is made absolute
                    ' and checked.
                    If m_srcfilename.IndexOf("Value:") < 0 Then
                        m_srcfilename = m_kernel.FileToAbsolutePath(m_srcfilename)
                        m_kernel.CheckFile(m_srcfilename, -1, 0, m_kernel.GetCurrentPageFilename(), ObjectName, "IMAGE:Load - m_srcfilename not found")
                    End If
                End If
            End If

            If (m_kernel.GetCurPageVersion() < m_kernel.VersionStringToDouble("9.0.0.0")) Then
                If m_keepratio = 1 And m_masks.Count <> 0 Then
                    m_keepratio = 0
                End If

                If m_keepratio = 1 And m_filename <> "" And m_masks.Count = 0 Then
                    Dim originalR As Rectangle
                    Dim x, y, w, h As Integer

                    m_bmp = New CBmp(m_filename)
                    m_objectwrp.CalculElementToFullSize(0, 0, 0, 0, x, y, w, h)
                    m_objectwrp.CalculFullSizeToElement(x, y, w, h, x, y, w, h)
                    ' The fitted rect is centered in the old box, so its offset moves the wrapper.
                    ' Example: a 200x200 box and a 400x200 picture give a 200x100 rect at Y 50, so
                    ' y grows by 50 and h becomes 100.
                    GetBmpBestFitRect(w, h, originalR)

                    If originalR.X <> 0 Or originalR.Y <> 0 Then
                        m_objectwrp.x = m_objectwrp.x + originalR.X
                        m_objectwrp.y = m_objectwrp.y + originalR.Y
                    End If
                    m_objectwrp.w = originalR.Width
                    m_objectwrp.h = originalR.Height
                End If

            End If

            If (m_kernel.GetCurPageVersion() >= m_kernel.VersionStringToDouble("9.0.0.0")) Then
                Try
                    fio.LoadStringW(s)
                    sv = s.Split(New Char() {" "c})
                    m_border_radius_check = CBool(sv(0))
                    m_border_radius = CInt(sv(1))
                    m_shadow_horizontal = CInt(sv(2))
                    m_shadow_vertical = CInt(sv(3))
                    m_shadow_blur = CInt(sv(4))
                    If sv.Count > 5 Then
                        m_border_style = CInt(sv(5))
                        m_border_thickness = CInt(sv(6))
                        m_border_color = sv(7)
                    End If

                    fio.LoadStringW(s)
                    sv = s.Split(New Char() {" "c})
                    m_shadow_check = CBool(sv(0))
                    ' Shadow color read in A, R, G, B order, matching the second line written by
                    ' Save.
                    m_shadowcolor = System.Drawing.Color.FromArgb(CInt(sv(1)), CInt(sv(2)), CInt(sv(3)), CInt(sv(4)))
                Catch : End Try
            Else

                ' Older pages get the default border and shadow settings. This also clears
                ' m_expandonclick, even if the second line set it.
                m_border_style = 0
                m_border_thickness = 1
                m_border_color = "ARGB:FF000000"
                m_border_radius_check = False
                m_border_radius = 10
                m_shadow_horizontal = 10
                m_shadow_vertical = 10
                m_shadow_blur = 5
                m_shadow_check = False
                m_shadowcolor = System.Drawing.Color.FromArgb(128, 0, 0, 0)
                m_expandonclick = False
            End If

            If (m_kernel.GetCurPageVersion() >= m_kernel.VersionStringToDouble("9.0.0.24")) Then
                fio.LoadStringW(s)
                ' Enum.Parse throws on a name it does not know. The outer Catch then turns that
                ' into a False result.
                m_imgOutputSize = System.Enum.Parse(GetType(IMAGE_OUTPUT_SIZE), s)
            End If


        Catch
            Return False
        End Try

        Return True


    End Function

    Public Overrides Function SetPageMarkerTag() As String

        ' Marker tag for this element type in the page data.
        Return "IMAGE {"

    End Function

    Public Overrides Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
        Dim nMask As Integer


        ' The OnClick script is brought in line with m_expandonclick before the settings are
        ' written, so the saved script and the saved flag agree.
        ExpandPopupSyncroJavascript()


        If m_filename = "" Then
            ' "NULL" stands for no file, and Load maps it back to empty.
            fio.WriteString("NULL")
        Else
            fio.WriteString(m_kernel.FileToRelatifPath(m_filename))
        End If

        If m_kernel.isjQueryMobileVersion() Then
            ' Concatenating a Boolean writes "True" or "False", which Load recognises to tell this
            ' format apart. Example desktop line: "False 1 0 0".
            fio.WriteString(m_expandonclick & " " & CStr(CInt(m_imageSizing)) & " " & m_PopupW & " " & m_PopupH)
        Else
            fio.WriteString(m_expandonclick & " " & m_keepratio & " " & m_PopupW & " " & m_PopupH)
        End If
        ' Fixed placeholders for the four lines that Load reads and discards.
        fio.WriteString("NULL")                 'text color
        fio.WriteString("0 0 0 0")              'overmode
        fio.WriteString("0 0 0 0")              'udfchar
        fio.WriteString("0 0 0 0")              'udfcharset

        '' nombre de masque
        nMask = m_masks.Count
        fio.WriteString(CStr(nMask))
        Dim index As Integer
        For index = 0 To nMask - 1
            fio.WriteString(m_kernel.FileToRelatifPath(m_masks(index).filename))
            fio.WriteString(m_kernel.FileToRelatifPath(m_masks(index).maskcolor.name))
        Next index

        ''src
        If nMask > 0 Then
            ' The source line follows only when there are masks, just as Load expects. A "Value:"
            ' source is written verbatim.
            If m_srcfilename.IndexOf("Value:") < 0 Then
                fio.WriteString(m_kernel.FileToRelatifPath(m_srcfilename))
            Else
                fio.WriteString(m_srcfilename)
            End If

        End If

        'border et shadow----------------
        fio.WriteString(-CInt(m_border_radius_check) & " " & m_border_radius & " " & m_shadow_horizontal & " " & m_shadow_vertical & " " & m_shadow_blur & " " & m_border_style & " " & m_border_thickness & " " & m_border_color)
        ' -CInt of a Boolean writes 1 for True and 0 for False, as in the border line above, and
        ' CBool reads that back. The color components follow in A, R, G, B order.
        fio.WriteString(-CInt(m_shadow_check) & " " & m_shadowcolor.A & " " & m_shadowcolor.R & " " & m_shadowcolor.G & " " & m_shadowcolor.B)

        ' Stored by name, so Load needs the enum names to stay the same.
        fio.WriteString(m_imgOutputSize.ToString())

        Return True
    End Function

    ''' <summary>
    ''' Registers the picture, the mask source and every mask file with the project under IMAGES
    ''' before saving. In mobile mode it also prepares the exported, possibly downscaled copy.
    ''' </summary>
    Public Overrides Sub PreSave()
        m_kernel.ImportFileToProject(m_filename, "IMAGES")
        m_kernel.ImportFileToProject(m_srcfilename, "IMAGES")
        If m_kernel.isjQueryMobileVersion() Then ResizeImageFileForHTML()

        Dim nMask As Integer
        ' Upper bound Count - 1, so an empty mask array skips the loop.
        nMask = m_masks.Count - 1
        Dim index As Integer
        For index = 0 To nMask
            m_kernel.ImportFileToProject(m_masks(index).filename, "IMAGES")
        Next index
    End Sub

    ''' <summary>
    ''' Keeps the action "&lt;Name&gt;.PopUp();" in the script function "&lt;Name&gt;_OnClick"
    ''' exactly when expand-on-click is set. For an element named Img1, that is Img1.PopUp(); inside
    ''' Img1_OnClick. Other actions in the function are kept in order.
    ''' </summary>
    Public Sub ExpandPopupSyncroJavascript()
        Dim lfctn As String = ObjectName & "_OnClick"
        Dim lAction As String = ObjectName + ".PopUp();"

        Dim alist() As String
        Dim alistCnt As Integer = -1, lActionFound As Boolean

        m_scriptparser.GetEventActionInFunction(m_kernel.LMScript, lfctn, alist)

        If m_expandonclick Then
            'on verifie par rapport aux actions visuelles -> expand sur this.click
            'on verifie que l'action existe dans le script
            lActionFound = False
            ' With no action list yet, the action goes in at index 0, and ReDim Preserve creates a
            ' one-element array.
            If alist Is Nothing Then
                alistCnt = 0
            Else
                For Each str As String In alist
                    If str = lAction Then
                        lActionFound = True
                        Exit For
                    End If
                Next

                ' The append index is the current count. ReDim Preserve to that index grows the
                ' array by one, so the action goes last.
                If lActionFound = False Then alistCnt = alist.Count
            End If

            If lActionFound = False Then
                ReDim Preserve alist(alistCnt)
                alist(alistCnt) = lAction
                ' The script is rewritten only when the action had to be added.
                m_scriptparser.SetEventActionInFunction(m_kernel.LMScript, lfctn, alist, m_kernel.LMScript)
            End If
        Else
            'on verifie par rapport aux actions visuelles -> expand sur this.click
            'on verifie que l'action existe dans le script
            lActionFound = False
            If Not alist Is Nothing Then
                For Each str As String In alist
                    If str = lAction Then
                        lActionFound = True
                        Exit For
                    End If
                Next

                ' Removal copies every other entry into an array one shorter. When the action was
                ' the only entry, the new array has bound -1 and the function is left empty.
                If lActionFound = True Then
                    Dim Idx, Idx2 As Integer
                    Idx = 0
                    Idx2 = 0
                    alistCnt = alist.Count
                    Dim newlist(alistCnt - 2) As String
                    For Idx = 0 To alistCnt - 1
                        If (alist(Idx) = lAction) Then
                            Continue For
                        End If
                        newlist(Idx2) = alist(Idx)
                        Idx2 = Idx2 + 1
                    Next
                    m_scriptparser.SetEventActionInFunction(m_kernel.LMScript, lfctn, newlist, m_kernel.LMScript)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Draws the bitmap scaled to wi x hi on a new 32-bit ARGB CBmp. It then clears each corner
    ''' outside a quarter arc to fully transparent pixels. The caller disposes the returned CBmp.
    ''' </summary>
    Private Function MakeRoundedCorners(bmp As Bitmap, Radius As Integer, wi As Integer, hi As Integer) As CBmp
        Dim returnBitmap As New CBmp(wi, hi, Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim grafx As Graphics
        grafx = returnBitmap.GetGraphics

        Dim bgcolor As Color = Color.FromArgb(0, 255, 255, 255)
        Dim bgbrush As New SolidBrush(bgcolor)
        grafx.DrawImage(bmp, 0, 0, wi, hi)
        ' Radius is used as the size of the arc's bounding square. It is enlarged by 1.4 and 1 and
        ' rounded back to Integer, so 10 becomes 15.
        Radius = Radius * 1.4 + 1
        ' SourceCopy writes the transparent brush's pixels as they are. Normal blending of a fully
        ' transparent color would leave the corners unchanged.
        grafx.CompositingMode = Drawing2D.CompositingMode.SourceCopy
        grafx.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim pa As Drawing2D.GraphicsPath = New Drawing2D.GraphicsPath()
        pa.AddArc(0, 0, Radius, Radius, 180, 90)
        pa.AddLine(0, 0, Radius, 0)
        pa.AddLine(0, 0, 0, Radius)
        grafx.FillPath(bgbrush, pa)
        pa.Dispose()

        pa = New Drawing2D.GraphicsPath()
        pa.AddArc(wi - 1 - Radius, 0, Radius, Radius, 270, 90)
        pa.AddLine(wi - 1, hi - 1 - Radius, wi - 1, 0)
        pa.AddLine(wi - 1, 0, wi - Radius, 0)
        grafx.FillPath(bgbrush, pa)
        pa.Dispose()

        pa = New Drawing2D.GraphicsPath()
        pa.AddArc(0, hi - 1 - Radius, Radius, Radius, 90, 90)
        pa.AddLine(0, hi - 1 - Radius, 0, hi - 1)
        pa.AddLine(0, hi - 1, Radius, hi - 1)
        grafx.FillPath(bgbrush, pa)
        pa.Dispose()

        pa = New Drawing2D.GraphicsPath()
        pa.AddArc(wi - 1 - Radius, hi - 1 - Radius, Radius, Radius, 0, 90)
        pa.AddLine(wi - 1 - Radius, hi - 1, wi - 1, hi - 1)
        pa.AddLine(wi - 1, hi - 1, wi - 1, hi - 1 - Radius)
        grafx.FillPath(bgbrush, pa)
        pa.Dispose()
        bgbrush.Dispose()
        grafx.Dispose()

        Return returnBitmap
    End Function

    ''' <summary>
    ''' Returns a wi x hi bitmap holding a rounded shadow shape shifted by the shadow offsets plus
    ''' half the blur. The unshifted shape area is cut back to transparent, so only the part outside
    ''' the image remains. The caller disposes it, as Draw does.
    ''' </summary>
    Public Function BuildShadow(wi As Integer, hi As Integer) As Bitmap
        Dim bmpShadow, bmpShadowSmooth As Bitmap
        Dim grafShadow, grafShadowSmooth As Graphics
        Dim transformation As Drawing2D.Matrix
        Dim cboxobj As LMBox.OBJBox = New LMBox.OBJBox
        Dim shapeWidth, shapeHeight As Integer

        shapeWidth = wi - m_shadow_horizontal
        shapeHeight = hi - m_shadow_vertical

        ' Integer assignment rounds the half-blur. With wi=200, horizontal offset 10 and blur 5,
        ' shapeWidth = 190 - 3 = 187. The translate below moves the shape by 13, so it ends exactly
        ' at 200.
        shapeWidth = shapeWidth - (m_shadow_blur / 2 + 0.5)
        shapeHeight = shapeHeight - (m_shadow_blur / 2 + 0.5)

        Dim path As System.Drawing.Drawing2D.GraphicsPath
        Dim shadowradius As Integer
        ' The shadow follows the border radius only while rounded corners are on. AddRoundRect
        ' then gets that value plus 1.
        If m_border_radius_check = False Then shadowradius = 0 Else shadowradius = m_border_radius
        path = New System.Drawing.Drawing2D.GraphicsPath

        cboxobj.AddRoundRect(path, 0, 0, shapeWidth, shapeHeight, CDbl(shadowradius + 1))

        Dim brushTransp As System.Drawing.SolidBrush = New SolidBrush(Color.FromArgb(0, 0, 0, 0))
        Dim brush2 As System.Drawing.SolidBrush = New SolidBrush(m_shadowcolor)
        transformation = New System.Drawing.Drawing2D.Matrix
        ' The shift is computed as Single, so with offset 10 and blur 5 it is 10 + 2.5 + 0.5 = 13.
        ' That is the shift the size reduction above was matched to.
        transformation.Translate(m_shadow_horizontal + m_shadow_blur / 2 + 0.5, m_shadow_vertical + m_shadow_blur / 2 + 0.5)

        bmpShadow = New Bitmap(wi, hi, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        grafShadow = Graphics.FromImage(bmpShadow)
        grafShadow.FillPath(brush2, path)
        Dim path2 As System.Drawing.Drawing2D.GraphicsPath = path.Clone
        path2.Transform(transformation)

        bmpShadowSmooth = New Bitmap(wi, hi, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
        grafShadowSmooth = Graphics.FromImage(bmpShadowSmooth)
        grafShadowSmooth.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        ' The shifted shape is filled with antialiasing. The unshifted cutout below is filled
        ' without it and with SourceCopy, which leaves a sharp transparent area where the image
        ' will cover.
        grafShadowSmooth.FillPath(brush2, path2)
        grafShadowSmooth.SmoothingMode = Drawing2D.SmoothingMode.None
        grafShadowSmooth.CompositingMode = Drawing2D.CompositingMode.SourceCopy
        grafShadowSmooth.FillPath(brushTransp, path)
        grafShadowSmooth.CompositingMode = Drawing2D.CompositingMode.SourceOver
        grafShadowSmooth.Dispose() : grafShadow.Dispose() : bmpShadow.Dispose()
        brushTransp.Dispose() : brush2.Dispose() : path.Dispose() : path2.Dispose() : transformation.Dispose()

        Return bmpShadowSmooth
    End Function

    ''' <summary>
    ''' Builds a rectangle path with quarter arcs of size 2 × radius at the corners and closes the
    ''' figure. A radius of 0 adds a plain rectangle, whose Double edges are rounded to Integer. A
    ''' negative radius keeps the straight lines but adds no arcs.
    ''' </summary>
    Public Sub AddRoundRect(ByVal gp As System.Drawing.Drawing2D.GraphicsPath, _
         ByVal X As Double, ByVal Y As Double, ByVal width As Double, _
         ByVal height As Double, ByVal radius As Double)

        If radius = 0 Then
            gp.AddRectangle(New Rectangle(X, Y, width, height))
        Else
            gp.AddLine(CSng(X + radius), CSng(Y), CSng(X + width - (radius * 2)), CSng(Y))
            If (radius > 0) Then gp.AddArc(CSng(X + width - (radius * 2)), CSng(Y), CSng(radius * 2), CSng(radius * 2), 270, 90)
            gp.AddLine(CSng(X + width), CSng(Y + radius), CSng(X + width), CSng(Y + height - (radius * 2)))
            If (radius > 0) Then gp.AddArc(CSng(X + width - (radius * 2)), CSng(Y + height - (radius * 2)), CSng(radius * 2), CSng(radius * 2), 0, 90)
            gp.AddLine(CSng(X + width - (radius * 2)), CSng(Y + height), CSng(X + radius), CSng(Y + height))
            If (radius > 0) Then gp.AddArc(CSng(X), CSng(Y + height - (radius * 2)), CSng(radius * 2), CSng(radius * 2), 90, 90)
            gp.AddLine(CSng(X), CSng(Y + height - (radius * 2)), CSng(X), CSng(Y + radius))
            If (radius > 0) Then gp.AddArc(CSng(X), CSng(Y), CSng(radius * 2), CSng(radius * 2), 180, 90)

            gp.CloseFigure()
        End If

    End Sub

    Public Sub DrawGrooveRidge(ByVal graf As System.Drawing.Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer, ByVal radius As Integer, ByVal pen1 As System.Drawing.Pen, ByVal pen2 As System.Drawing.Pen)

        'coin exterieur
        radius = radius / 2
        ' The outer pass draws with the pens swapped. The inner pass below uses them in the given
        ' order, which gives the two-tone look.
        DrawInSetOutSet(graf, xi, yi, wi, hi, radius, pen2, pen1)

        'coin interieur
        pen1.Width = (pen1.Width / 2) + 1
        pen2.Width = (pen2.Width / 2) + 1
        DrawInSetOutSet(graf, xi + m_border_thickness / 4, yi + m_border_thickness / 4, wi - m_border_thickness / 2, hi - m_border_thickness / 2, radius, pen1, pen2)
    End Sub

    ''' <summary>
    ''' Strokes a rounded rectangle inset by half the border thickness, so the pen stays inside the
    ''' box. Example: thickness 4 and a 100x50 box at 0,0 give a path at 2,2 of size 96x46. Two clip
    ''' areas split the border along the top-right to bottom-left diagonal so each half gets its own
    ''' pen.
    ''' </summary>
    Public Sub DrawInSetOutSet(ByVal graf As System.Drawing.Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer, ByVal radius As Integer, ByVal pen1 As System.Drawing.Pen, ByVal pen2 As System.Drawing.Pen)
        Dim x, y, w, h As Integer
        Dim cp1, cp2, cp3, cp4, cp5 As Point
        Dim p1, p2 As Drawing2D.GraphicsPath
        Dim r As Double

        radius = radius / 2

        x = Int(xi + m_border_thickness / 2)
        y = Int(yi + m_border_thickness / 2)
        w = Int(wi - m_border_thickness)
        h = Int(hi - m_border_thickness)
        r = radius

        'coin exterieur
        Dim pathTmp As System.Drawing.Drawing2D.GraphicsPath
        pathTmp = New System.Drawing.Drawing2D.GraphicsPath
        AddRoundRect(pathTmp, x, y, w, h, r)

        ' cp2 and cp5 are the top-right and bottom-left corners. cp3 and cp4 sit inset by the
        ' thickness between them, and both clip polygons share the edge running through these four
        ' points.
        cp2 = New Point(xi + wi - 1, yi)
        cp3 = New Point(xi + wi - 1 - m_border_thickness, yi + m_border_thickness)
        cp4 = New Point(xi + m_border_thickness, yi + hi - 1 - m_border_thickness)
        cp5 = New Point(xi, yi + hi - 1)


        p2 = New Drawing2D.GraphicsPath
        cp1 = New Point(xi, yi)
        p2.AddLine(cp1, cp2)
        p2.AddLine(cp2, cp3)
        p2.AddLine(cp3, cp4)
        p2.AddLine(cp4, cp5)
        p2.AddLine(cp5, cp1)

        p1 = New Drawing2D.GraphicsPath
        cp1 = New Point(xi + wi - 1, yi + hi - 1)
        p1.AddLine(cp1, cp2)
        p1.AddLine(cp2, cp3)
        p1.AddLine(cp3, cp4)
        p1.AddLine(cp4, cp5)
        p1.AddLine(cp5, cp1)


        ' The top-left polygon (p2) is stroked with pen2 and the bottom-right polygon (p1) with
        ' pen1. ResetClip between them stops the first clip from limiting the second stroke.
        graf.SetClip(p2)
        graf.DrawPath(pen2, pathTmp)
        graf.ResetClip()

        graf.SetClip(p1)
        graf.DrawPath(pen1, pathTmp)
        graf.ResetClip()
    End Sub

    ''' <summary>
    ''' With style 0, the bitmap fills the whole box. Otherwise it is inset by the thickness on each
    ''' side and a border is drawn over the edge. Example: thickness 3 and a 100x80 box give the
    ''' image at 3,3 with size 94x74.
    ''' </summary>
    Public Sub Draw2(ByVal graf As System.Drawing.Graphics, ByVal bmp As CBmp, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer)
        Dim x, y, w, h As Integer
        Dim borderColor As System.Drawing.Color
        Dim alpha, blue, red, green As Integer
        Dim alpha_d As Double
        Dim r As Integer

        graf.InterpolationMode = Drawing2D.InterpolationMode.Default
        graf.PixelOffsetMode = Drawing2D.PixelOffsetMode.Half

        If m_border_style = 0 Then
            bmp.Draw(graf, xi, yi, wi, hi)
            Exit Sub
        End If

        x = xi + m_border_thickness
        y = yi + m_border_thickness
        w = wi - 2 * m_border_thickness
        h = hi - 2 * m_border_thickness
        bmp.Draw(graf, x, y, w, h)

        m_kernel.FindColorInPalette(m_border_color, alpha_d, red, green, blue, alpha, -1)
        ' FindColorInPalette returns alpha as a fraction, so it is scaled by 255 here.
        borderColor = System.Drawing.Color.FromArgb(alpha_d * 255, red, green, blue)
        Dim path As System.Drawing.Drawing2D.GraphicsPath

        r = m_border_radius
        ' The border is drawn round only while the rounded-corner check is on. The bitmap itself
        ' is not clipped here.
        If m_border_radius_check = False Then r = 0

        Select Case m_border_style
            Case 1  'pleine
                Dim wpen As Pen
                wpen = New Pen(borderColor, m_border_thickness)
                wpen.DashStyle = Drawing2D.DashStyle.Solid
                Dim py As Integer
                Dim li, hi2 As Integer
                Dim px As Integer
                ' The pen is centered on its path. Placing the path half a thickness inside keeps
                ' the stroke within xi..xi+wi. Int truncates the half pixel.
                py = Int(yi + m_border_thickness / 2)
                px = Int(xi + m_border_thickness / 2)
                li = Int(wi - m_border_thickness)
                hi2 = Int(hi - m_border_thickness)

                'dessin du path
                path = New System.Drawing.Drawing2D.GraphicsPath
                AddRoundRect(path, px, py, li, hi2, r)
                graf.DrawPath(wpen, path)
            Case 2  'point√©
                Dim wpen As Pen
                wpen = New Pen(borderColor, m_border_thickness)
                wpen.DashStyle = Drawing2D.DashStyle.Dot
                wpen.DashCap = Drawing2D.DashCap.Round
                Dim py As Integer
                Dim li, hi2 As Integer
                Dim px As Integer
                py = Int(yi + m_border_thickness / 2)
                px = Int(xi + m_border_thickness / 2)
                li = Int(wi - m_border_thickness)
                hi2 = Int(hi - m_border_thickness)

                'dessin du path
                path = New System.Drawing.Drawing2D.GraphicsPath
                AddRoundRect(path, px, py, li, hi2, r)
                graf.DrawPath(wpen, path)
            Case 3
                Dim wpen As Pen
                wpen = New Pen(borderColor, m_border_thickness)
                wpen.DashStyle = Drawing2D.DashStyle.Dash
                Dim py As Integer
                Dim li, hi2 As Integer
                Dim px As Integer
                py = Int(yi + m_border_thickness / 2)
                px = Int(xi + m_border_thickness / 2)
                li = Int(wi - m_border_thickness)
                hi2 = Int(hi - m_border_thickness)

                'dessin du path
                path = New System.Drawing.Drawing2D.GraphicsPath
                AddRoundRect(path, px, py, li, hi2, r)
                graf.DrawPath(wpen, path)
            Case 4 'double-bordure
                Dim path2 As System.Drawing.Drawing2D.GraphicsPath
                Dim py, px, li, hi2 As Integer
                Dim thickness As Integer
                Dim wpen As Pen

                ' A double border uses two strokes of one third of the thickness: one at the outer
                ' edge and one at the inner edge. Example: thickness 9 gives a pen of 3, outer
                ' path at Int(xi + 1.5) and inner path at Int(xi + 7.5). These corners use the pen
                ' thickness as radius, not the border radius.
                thickness = m_border_thickness / 3
                wpen = New Pen(borderColor, thickness)
                wpen.DashStyle = Drawing2D.DashStyle.Solid
                py = Int(yi + thickness / 2)
                px = Int(xi + thickness / 2)
                li = Int(wi - thickness)
                hi2 = Int(hi - thickness)
                path2 = New System.Drawing.Drawing2D.GraphicsPath
                AddRoundRect(path2, px, py, li, hi2, thickness)
                graf.DrawPath(wpen, path2)

                path2 = New System.Drawing.Drawing2D.GraphicsPath
                py = Int(yi + m_border_thickness - thickness / 2)
                px = Int(xi + m_border_thickness - thickness / 2)
                li = Int(wi - 2 * m_border_thickness + thickness)
                hi2 = Int(hi - 2 * m_border_thickness + thickness)
                AddRoundRect(path2, px, py, li, hi2, thickness)
                graf.DrawPath(wpen, path2)
            Case 5 'encoche
                ' Groove and ridge use the border color and a darker copy with each component
                ' divided by 3. The two cases differ only in which pen DrawGrooveRidge receives
                ' first.
                DrawGrooveRidge(graf, xi, yi, wi, hi, r, New System.Drawing.Pen(System.Drawing.Color.FromArgb(borderColor.A, borderColor.R / 3, borderColor.G / 3, borderColor.B / 3), m_border_thickness), New System.Drawing.Pen(borderColor, m_border_thickness))
            Case 6 'arrete
                DrawGrooveRidge(graf, xi, yi, wi, hi, r, New System.Drawing.Pen(borderColor, m_border_thickness), New System.Drawing.Pen(System.Drawing.Color.FromArgb(borderColor.A, borderColor.R / 3, borderColor.G / 3, borderColor.B / 3), m_border_thickness))
            Case 7 'Incurver
                ' Inset gives the bottom-right side 80% brightness and the top-left side 50%.
                ' Outset swaps the two.
                DrawInSetOutSet(graf, xi, yi, wi, hi, r, New System.Drawing.Pen(System.Drawing.Color.FromArgb(borderColor.A, borderColor.R * 0.8, borderColor.G * 0.8, borderColor.B * 0.8), m_border_thickness), New System.Drawing.Pen(System.Drawing.Color.FromArgb(borderColor.A, borderColor.R * 0.5, borderColor.G * 0.5, borderColor.B * 0.5), m_border_thickness))
            Case 8 'excurver
                DrawInSetOutSet(graf, xi, yi, wi, hi, r, New System.Drawing.Pen(System.Drawing.Color.FromArgb(borderColor.A, borderColor.R * 0.5, borderColor.G * 0.5, borderColor.B * 0.5), m_border_thickness), New System.Drawing.Pen(System.Drawing.Color.FromArgb(borderColor.A, borderColor.R * 0.8, borderColor.G * 0.8, borderColor.B * 0.8), m_border_thickness))
        End Select
    End Sub

    Public Overrides Sub Draw(ByVal graf As System.Drawing.Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer)
        Dim x, y, w, h, wr, hr As Integer
        Dim bmpShadow As Bitmap

        ' With no picture loaded, a translucent grey box with a black frame is drawn, and the
        ' placeholder thumbnail is centered in its native size.
        If Not m_bmp.Active() Then
            graf.FillRectangle(New SolidBrush(System.Drawing.Color.FromArgb(70, 0, 0, 0)), xi, yi, wi, hi)
            graf.DrawRectangle(Pens.Black, xi, yi, wi - 1, hi - 1)


            wr = m_bmpThumbnail.Width
            hr = m_bmpThumbnail.Height
            graf.DrawImage(m_bmpThumbnail, CSng(xi + (wi - wr) / 2), CSng(yi + (hi - hr) / 2), wr, hr)
        Else
            x = xi : y = yi : w = wi : h = hi

            ' In mobile mode, the target rect follows m_imageSizing. m_keepratio is also set to
            ' match, because GetBmpBestFitRect, DrawThumbnail and SetTabPosition still read it.
            If m_kernel.isjQueryMobileVersion Then
                Select Case m_imageSizing
                    Case IMAGE_SIZING.NONE
                        ' NONE draws at the picture's native size. It also resizes the wrapper to
                        ' that size (the width only when not full width) and asks the kernel to
                        ' re-lay out. Drawing can therefore change the layout.
                        m_keepratio = 1
                        w = m_bmp.Width
                        h = m_bmp.Height

                        If m_kernel.isjQueryMobileVersion() Then
                            If m_objectwrp.h <> h Or (m_objectwrp.IsFullWidth = 0 AndAlso m_objectwrp.w <> w) Then
                                m_objectwrp.h = h
                                If m_objectwrp.IsFullWidth = 0 Then
                                    m_objectwrp.w = w
                                End If
                                m_kernel.ReflectPropertyChange(ObjectName)
                                m_kernel.ReflectSizeChange(ObjectName)
                                m_kernel.PlaceFloatingBoxs()
                            End If
                        End If

                    Case IMAGE_SIZING.BESTFIT
                        m_keepratio = 1
                        ' BESTFIT fits the whole picture inside the box and centers it.
                        GetBestFitRectMobile(m_bmp.Width, m_bmp.Height, w, h, x, y, w, h)

                    Case IMAGE_SIZING.STRETCH
                        ' STRETCH keeps the full box and ignores the picture's proportions.
                        m_keepratio = 0

                    Case IMAGE_SIZING.ZOOM
                        m_keepratio = 1
                        ' ZOOM covers the whole box. The offsets turn negative, so the overflow is
                        ' centered.
                        GetZoomMobile(m_bmp.Width, m_bmp.Height, w, h, x, y, w, h)
                    Case IMAGE_SIZING.MAXWIDTH
                        m_keepratio = 1
                        ' MAXWIDTH keeps the box width and derives the height from the picture's
                        ' ratio. A 600x400 picture at width 300 gives a ratio of 1.5 and a height
                        ' of 200. The wrapper height is updated to that value.
                        Dim ratio As Double = m_bmp.Width / m_bmp.Height
                        Dim lhBestFit As Integer = w / ratio
                        GetBestFitRectMobile(m_bmp.Width, m_bmp.Height, w, lhBestFit, x, y, w, h)
                        If m_objectwrp.h <> lhBestFit Then
                            m_objectwrp.h = lhBestFit
                            m_kernel.ReflectPropertyChange(ObjectName)
                            m_kernel.ReflectSizeChange(ObjectName)
                            m_kernel.PlaceFloatingBoxs()
                        End If

                End Select
            ElseIf m_keepratio Then
                ' In desktop mode, any nonzero m_keepratio fits the picture inside the box.
                GetBestFitRectMobile(m_bmp.Width, m_bmp.Height, w, h, x, y, w, h)
            End If

            ' The shadow covers the full rect and is drawn first, so the image lies on top of it.
            If m_shadow_check Then
                bmpShadow = BuildShadow(w, h)
                graf.DrawImage(bmpShadow, x, y)
                bmpShadow.Dispose()
            End If

            If m_border_radius_check Or m_shadow_check Then
                Dim w2, h2 As Integer
                w2 = w : h2 = h
                ' With a shadow, the image shrinks by the offsets so the shadow shows to the right
                ' and below. Example: 200x150 with offsets of 10 gives 190x140. A result of 0 or
                ' less falls back to the full size.
                If m_shadow_check Then
                    w2 = w2 - m_shadow_horizontal
                    h2 = h2 - m_shadow_vertical
                    If w2 <= 0 Then w2 = w
                    If h2 <= 0 Then h2 = h
                End If
                ' Rounded image corners are made only when there is no border style. With a
                ' border, Draw2 rounds just the border stroke.
                If m_border_radius_check And m_border_style = 0 Then
                    Dim roundbmp As CBmp
                    ' A copy is rounded so m_bmp keeps its pixels. Both temporary bitmaps are
                    ' disposed after drawing.
                    Dim copybmp As Bitmap = m_bmp.GetCopyBitmap
                    roundbmp = MakeRoundedCorners(copybmp, m_border_radius, w2, h2)
                    Draw2(graf, roundbmp, x, y, w2, h2)
                    copybmp.Dispose()
                    roundbmp.Dispose()
                Else
                    Draw2(graf, m_bmp, x, y, w2, h2)

                End If
            Else
                Draw2(graf, m_bmp, x, y, w, h)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Fits the source inside the destination and keeps its proportions: w and h get the fitted
    ''' size, and x and y grow by the centering offset. If any size is 0, the outputs stay
    ''' unchanged. Example: 600x400 into 300x300 compares 0.5 with 0.75, gives h = Int(300 × 400 /
    ''' 600 + 0.5) = 200 and moves y by 50.
    ''' </summary>
    Public Sub GetBestFitRectMobile(ByVal nSrcWidth As Integer, ByVal nSrcHeight As Integer, ByVal nDestWidth As Integer, ByVal nDestHeight As Integer, ByRef x As Integer, ByRef y As Integer, ByRef w As Integer, ByRef h As Integer)
        If nSrcWidth = 0 Or nSrcHeight = 0 Or nDestWidth = 0 Or nDestHeight = 0 Then Exit Sub
        w = nDestWidth
        h = nDestHeight

        If (nDestWidth / nSrcWidth) = (nDestHeight / nSrcHeight) Then Exit Sub

        If (nDestWidth / nSrcWidth) > (nDestHeight / nSrcHeight) Then
            ' Height scaling
            w = Int(nDestHeight * nSrcWidth / nSrcHeight + 0.5)
            x = x + Int((nDestWidth - w) / 2)
        Else
            'Width scaling
            h = Int(nDestWidth * nSrcHeight / nSrcWidth + 0.5)
            y = y + Int((nDestHeight - h) / 2)
        End If
    End Sub

    ''' <summary>
    ''' Scales the source to cover the destination, keeping its proportions, and centers it with a
    ''' negative offset. Example: 600x400 into 300x300 gives w = Int(300 × 600 / 400 + 0.5) = 450
    ''' and moves x by -75. If any size is 0, the outputs stay unchanged.
    ''' </summary>
    Public Sub GetZoomMobile(ByVal nSrcWidth As Integer, ByVal nSrcHeight As Integer, ByVal nDestWidth As Integer, ByVal nDestHeight As Integer, ByRef x As Integer, ByRef y As Integer, ByRef w As Integer, ByRef h As Integer)
        If nSrcWidth = 0 Or nSrcHeight = 0 Or nDestWidth = 0 Or nDestHeight = 0 Then Exit Sub
        w = nDestWidth
        h = nDestHeight

        If (nDestWidth / nSrcWidth) = (nDestHeight / nSrcHeight) Then Exit Sub

        If (nDestWidth / nSrcWidth) > (nDestHeight / nSrcHeight) Then
            ' Width scaling
            h = Int(nDestWidth * nSrcHeight / nSrcWidth + 0.5)
            y = y + (-Int(Math.Abs(nDestHeight - h))) / 2
        Else
            ' Height scaling
            w = Int(nDestHeight * nSrcWidth / nSrcHeight + 0.5)
            x = x + (-Int(Math.Abs(nDestWidth - w))) / 2
        End If
    End Sub

    Public Overrides Sub DrawThumbnail(ByVal graf As System.Drawing.Graphics, ByVal wi As Integer, ByVal hi As Integer)
        ' With no picture loaded, the placeholder fills the thumbnail.
        If Not m_bmp.Active() Then
            graf.DrawImage(m_bmpThumbnail, 0, 0, wi, hi)
        Else
            ' With keepratio 1, a white background fills the area not covered by the centered
            ' fitted picture. Otherwise the picture is stretched over the whole thumbnail.
            If m_keepratio = 1 Then
                Dim r As Rectangle

                graf.FillRectangle(Brushes.White, 0, 0, wi, hi)

                GetBmpBestFitRect(wi, hi, r)
                m_bmp.Draw(graf, r.X, r.Y, r.Width, r.Height)
            Else
                m_bmp.Draw(graf, 0, 0, wi, hi)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes the CSS for this element. The popup rules come first in desktop mode, then the object
    ''' rule, with extra properties inserted before its closing braces, is handed to the base class.
    ''' An Inner rule for the img follows, sized for border and shadow.
    ''' </summary>
    Public Overrides Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean
        Dim nPaddingTop As Integer, nPaddingLeft As Integer, nPaddingRight As Integer, nPaddingBottom As Integer
        Dim strPositionAbsolute, strBorder, strBorderRadius, strBoxShadow As String
        Dim sizesplitter As Integer
        ' The shadow offsets, subtracted from the widths and heights. Both drop to 0 when there is
        ' no shadow.
        Dim sizesplitterVertical As Integer = m_shadow_vertical
        Dim sizesplitterHorizontal As Integer = m_shadow_horizontal

        ' When no popup size is stored, the picture is fitted into 800x800. This value is stored
        ' and also used by ExportToDHTML.
        If m_PopupW <= 0 Or m_PopupH <= 0 Then
            Dim rect As Rectangle

            GetBmpBestFitRect(800, 800, rect)
            m_PopupW = rect.Width
            m_PopupH = rect.Height

        End If

        strPositionAbsolute = "position: absolute;"

        nPaddingTop = 0
        nPaddingRight = 0
        nPaddingLeft = 0
        nPaddingBottom = 0
        GetPadding(nPaddingTop, nPaddingRight, nPaddingLeft, nPaddingBottom)

        sizesplitter = 0
        strBorder = "border:0px;"
        If (m_border_style > 0) Then
            Dim c As System.Drawing.Color
            Dim blue, red, green, alpha As Integer
            Dim alpha_d As Double
            Dim Alpha_str As String
            ' A CSS border without box-sizing adds to the box, so the desktop Inner rule subtracts
            ' twice the thickness. Example: width 200, thickness 2 and shadow offset 10 give 200 -
            ' 4 - 10 = 186 px.
            sizesplitter = 2 * m_border_thickness

            strBorder = "border: " & m_border_thickness & "px"
            Select Case m_border_style
                Case 1  'pleine
                    strBorder = strBorder & " solid "
                Case 2  'point√©
                    strBorder = strBorder & " dotted "
                Case 3  'pointill√©
                    strBorder = strBorder & " dashed "
                Case 4  'double bordure
                    strBorder = strBorder & " double "

                Case 5  'encoch√©
                    strBorder = strBorder & " groove "
                Case 6  'ar√™te
                    strBorder = strBorder & " ridge "
                Case 7  'inset
                    strBorder = strBorder & " inset "

                Case 8  'Outset
                    strBorder = strBorder & " outset "

            End Select
            m_kernel.FindColorInPalette(m_border_color, alpha_d, red, green, blue, alpha, -1)
            c = System.Drawing.Color.FromArgb(alpha_d * 255, red, green, blue)
            ' The alpha is written with one decimal, for example 0.5. Any comma from a culture's
            ' decimal separator is replaced by a dot so the CSS stays valid.
            Alpha_str = Replace(Format(c.A / 255, "0.0"), ",", ".")
            strBorder = strBorder & "rgba(" & c.R & "," & c.G & "," & c.B & "," & Alpha_str & ");"
        End If

        strBorderRadius = ""
        If m_border_radius_check Then
            Dim borderRadius_str As String
            borderRadius_str = "border-radius:" & m_border_radius & "px;"
            ' The same rule is repeated with the -webkit- and -moz- prefixes.
            strBorderRadius = borderRadius_str & "-webkit-" & borderRadius_str & "-moz-" & borderRadius_str
        End If

        strBoxShadow = ""
        If (m_shadow_check) Then
            Dim boxShadow_str As String
            boxShadow_str = "box-shadow:" & m_shadow_horizontal & "px " & m_shadow_vertical & "px " & m_shadow_blur & "px rgba(" & m_shadowcolor.R & "," & m_shadowcolor.G & "," & m_shadowcolor.B & ",0.5);"
            strBoxShadow = boxShadow_str & "-webkit-" & boxShadow_str & "-moz-" & boxShadow_str
        Else
            ' Without a shadow, nothing is subtracted for it from the Inner size.
            sizesplitterHorizontal = 0
            sizesplitterVertical = 0
        End If


        'image popup
        If Not m_kernel.isjQueryMobileVersion() And m_expandonclick Then
            fio.WriteString("#" & userid & "PopUp {display:none;overflow:hidden;z-index:999}")
            fio.WriteString("#" & userid & "PopUpInner {" & strPositionAbsolute & "width:" & m_PopupW.ToString() & "px;height:" & m_PopupH.ToString() & "px;border:0px;overflow:hidden;}")
        End If


        ' IsChildsAlign 2 is the alignment Init sets in mobile mode.
        If m_kernel.isjQueryMobileVersion() And m_objectwrp.IsChildsAlign = 2 Then
            'on depasse les objectlayout, center se fera a partir du contentjq.outside-c comme la toolbar
            strCSSObj = strCSSObj.Replace("}", "text-align: center;}")
        End If

        ' Replace acts on each closing brace in strCSSObj. The minimum width is w less the
        ' wrapper's horizontal padding.
        strCSSObj = strCSSObj.Replace("}", "min-width:" & (w - m_objectwrp.padding_left - m_objectwrp.padding_right).ToString() & "px;}")
        If m_kernel.isjQueryMobileVersion Then
            Dim lCollInlineStyles As Dictionary(Of String, String)
            lCollInlineStyles = New Dictionary(Of String, String)
            lCollInlineStyles.Add("padding-top", m_objectwrp.padding_top.ToString() & "px")
            lCollInlineStyles.Add("padding-bottom", m_objectwrp.padding_bottom.ToString() & "px")

            Dim lMinHeight As Double
            ' The height excluding the vertical padding, clamped at 0. Example: h 120 with 10 px
            ' top and bottom gives 100px for both height and min-height.
            lMinHeight = m_objectwrp.h - m_objectwrp.padding_top - m_objectwrp.padding_bottom
            If lMinHeight < 0 Then lMinHeight = 0

            lCollInlineStyles.Add("height", lMinHeight.ToString & "px")
            lCollInlineStyles.Add("min-height", lMinHeight.ToString & "px")

            strCSSObj = updateStrCSSObj(strCSSObj, lCollInlineStyles, Nothing)
        End If

        ' The base class writes the object rule only after the inserts above, so they are
        ' included.
        MyBase.ExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)

        If m_kernel.isjQueryMobileVersion Then
            Dim sLeft, [sTop], strOtherProperties, strSize, strHeight, strInnerStyle As String
            Dim wRatio As Double
            Dim hRatio As Double

            'preparation pour l integration de jquerymobile: le composant = css + fichier js
            sLeft = "left:0px;"
            [sTop] = "top:0px;"
            ' The ratios are relative to the picture's native size. The cases below take the
            ' smaller or the larger one as the existing comment explains.
            wRatio = w / m_bmp.Width
            hRatio = h / m_bmp.Height
            strSize = "width:" & m_bmp.Width & "px;"
            strHeight = "height:" & m_bmp.Height & "px;"
            strOtherProperties = " box-sizing: border-box; -moz-box-sizing: border-box; -webkit-box-sizing: border-box; "
            strInnerStyle = ""

            ' The ratios scale the native bitmap size. BESTFIT and MAXWIDTH take the smaller
            ' ratio, so the image fits inside; ZOOM takes the larger, so it covers. For a 600x400
            ' image in 300x300: fit gives 300x200 with top 50, cover gives 450x300 with left -75.
            Select Case m_imageSizing
                Case IMAGE_SIZING.NONE
                    ' NONE keeps the native width and height and places the image at top 0 and
                    ' left 0.
                    strInnerStyle += ""


                Case IMAGE_SIZING.BESTFIT
                    If wRatio <= hRatio Then
                        strSize = "width:" & w - sizesplitterHorizontal & "px;"
                        strHeight = "height:" & (m_bmp.Height * wRatio) - sizesplitterVertical & "px;"

                        [sTop] = "top:" & (h - (m_bmp.Height * wRatio)) / 2 & "px;"
                    Else
                        strSize = "width:" & (m_bmp.Width * hRatio) - sizesplitterHorizontal & "px;"
                        strHeight = "height:" & h - sizesplitterVertical & "px;"

                        sLeft = "left:" & (w - (m_bmp.Width * hRatio)) / 2 & "px;"
                    End If
                    strInnerStyle += "margin:0 auto;display:block;"

                Case IMAGE_SIZING.STRETCH
                    ' A full-width STRETCH image uses 100% instead of a pixel width.
                    If m_objectwrp.IsFullWidth <> 0 Then
                        strSize = "width:100%;"
                    Else
                        strSize = "width:" & w - sizesplitterHorizontal & "px;"
                    End If

                    strHeight = "height:" & h - sizesplitterVertical & "px;"

                Case IMAGE_SIZING.ZOOM
                    If wRatio >= hRatio Then
                        strSize = "width:" & w - sizesplitterHorizontal & "px;"
                        strHeight = "height:" & (m_bmp.Height * wRatio) - sizesplitterVertical & "px;"

                        [sTop] = "top:" & (h - (m_bmp.Height * wRatio)) / 2 & "px;"
                    Else
                        strSize = "width:" & (m_bmp.Width * hRatio) - sizesplitterHorizontal & "px;"
                        strHeight = "height:" & h - sizesplitterVertical & "px;"

                        sLeft = "left:" & (w - (m_bmp.Width * hRatio)) / 2 & "px;"
                    End If
                    strInnerStyle += "margin:0 auto;display:block;"


                Case IMAGE_SIZING.MAXWIDTH
                    If wRatio <= hRatio Then
                        strSize = "width:" & w - sizesplitterHorizontal & "px;"
                        strHeight = "height:" & (m_bmp.Height * wRatio) - sizesplitterVertical & "px;"

                        [sTop] = "top:" & (h - (m_bmp.Height * wRatio)) / 2 & "px;"
                    Else
                        strSize = "width:" & (m_bmp.Width * hRatio) - sizesplitterHorizontal & "px;"
                        strHeight = "height:" & h - sizesplitterVertical & "px;"

                        sLeft = "left:" & (w - (m_bmp.Width * hRatio)) / 2 & "px;"
                    End If
                    strInnerStyle += "margin:0 auto;display:block;"
            End Select

            ' The offsets, border, radius and shadow all go on the img rule. The border-box sizing
            ' keeps the border inside the computed width and height.
            strInnerStyle = (strInnerStyle & strSize & strHeight & strPositionAbsolute & [sTop] & sLeft & strBorder & strBorderRadius & strBoxShadow & strOtherProperties)
            fio.WriteString("#" & userid & "Inner {" & strInnerStyle & "}")
        Else
            ' Desktop Inner size: the box less the border on both sides and the shadow offsets.
            fio.WriteString("#" & userid & "Inner {" & strPositionAbsolute & "width:" & (w - sizesplitter - sizesplitterHorizontal).ToString() & "px;height:" & (h - sizesplitter - sizesplitterVertical).ToString() & "px;" & strBorder & strBorderRadius & strBoxShadow & "}")
        End If

        Return True

    End Function

    ''' <summary>
    ''' Returns a scaled-down copy of the picture sized to a step of 240 px, or the original path
    ''' when no resize applies. The path is also returned on any error, and for GIFs or unknown
    ''' extensions.
    ''' </summary>
    Public Function GenerateSmallerImage(ByVal filename As String) As String

        Dim ext As String
        Dim fi As IO.FileInfo

        fi = New IO.FileInfo(filename)
        ext = fi.Extension.ToLower()

        ' only change image files, return  the original
        If validExtensions.Contains(ext) = False Then
            Return filename
        End If

        'cas du gif -> pas de changement
        If ext = ".gif" Then
            Return filename
        End If

        'pas de width/height de reference -> return the original
        If m_objectwrp.w <= 0 Or m_objectwrp.h <= 0 Then
            Return filename
        End If

        Try
            Dim inputBmp As Bitmap = New Bitmap(filename)
            If inputBmp.Height <= 0 Or inputBmp.Width <= 0 Then
                Return filename
            End If

            Dim ratio As Double = inputBmp.Width / inputBmp.Height
            Dim isLimitedInHeight As Boolean = False
            Dim limitedSizePx As Integer = 0, inputSizepx As Integer = 0

            ' A picture that is square or taller than wide is limited by the element's width and
            ' compared on its own width. A wider picture is limited by the element's height and
            ' compared on its height.
            If ratio <= 1.0 Then
                isLimitedInHeight = False
                limitedSizePx = m_objectwrp.w 'limite max alorsqu il est mobile.... on utilse width au lieu de height dans ce cas
                inputSizepx = inputBmp.Width
            Else
                isLimitedInHeight = True
                limitedSizePx = m_objectwrp.h 'limite max alorsqu il est mobile.... on utilse width au lieu de height dans ce cas
                inputSizepx = inputBmp.Height
            End If

            ' An image at most one step larger than the limit is not worth resizing. A limit above
            ' the largest step is left as it is.
            If ((limitedSizePx + BASESIZE_WIDTH >= inputSizepx) Or limitedSizePx > NumberOfResize * BASESIZE_WIDTH) Then
                inputBmp.Dispose()
                Return filename
            End If

            Dim sizeInPx As Integer = 0
            Dim smallerFilename As String = ""
            'on boucle pour arrondir par defaut
            For i = NumberOfResize To 1 Step -1
                ' Scanning down from step 7 picks the smallest step at or above the limit for
                ' which the picture is larger still. Example: a 2000x1000 picture in a 300 px high
                ' element reaches i = 2, giving 480 px, a 960x480 copy and the suffix
                ' _LMResized_2.
                If limitedSizePx > BASESIZE_WIDTH * (i - 1) And inputSizepx > BASESIZE_WIDTH * i Then
                    sizeInPx = BASESIZE_WIDTH * i
                    smallerFilename = filename.Substring(0, filename.LastIndexOf(".")) & SIZE_STRING & i
                    Exit For
                End If
            Next

            If sizeInPx <> 0 Then
                'calcul de la nvlle dimension
                Dim width As Integer = 0
                Dim height As Integer = 0

                If isLimitedInHeight Then
                    height = sizeInPx
                    ' The other side follows from the ratio, with the Double result rounded to
                    ' Integer on assignment.
                    width = sizeInPx * ratio
                Else
                    width = sizeInPx
                    height = sizeInPx / ratio
                End If

                'compute thumbnail
                Dim outputBmp As Bitmap
                Dim grafOutput As Graphics
                outputBmp = New Bitmap(width, height)
                grafOutput = Graphics.FromImage(outputBmp)
                grafOutput.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                grafOutput.DrawImage(inputBmp, New Rectangle(0, 0, width, height), New Rectangle(0, 0, inputBmp.Width, inputBmp.Height), GraphicsUnit.Pixel)

                grafOutput.Dispose()
                inputBmp.Dispose()
                Dim ext_tmp As String
                Dim format = System.Drawing.Imaging.ImageFormat.Png
                ext_tmp = ext
                ' JPEG files stay JPEG. Every other format is written as PNG with a .png
                ' extension.
                Select Case ext
                    Case ".jpg", ".jpeg"
                        format = System.Drawing.Imaging.ImageFormat.Jpeg
                    Case ".gif"
                        '' on ne change pas le format
                    Case Else
                        ext_tmp = ".png"
                        format = System.Drawing.Imaging.ImageFormat.Png
                End Select

                smallerFilename = smallerFilename & ext_tmp
                outputBmp.Save(smallerFilename, format)
                outputBmp.Dispose()

                'relative webpath a recalculer
                Return smallerFilename

            End If

            Return filename
        Catch ex As Exception

        End Try

        Return filename

    End Function

    ''' <summary>
    ''' Prepares the picture that a mobile export publishes. It works only on local or UNC files
    ''' with a known picture extension. A file already under WebPath is used in place; otherwise it
    ''' is copied to its export path unless an identical copy is there. The copy is then scaled down
    ''' to the chosen quality. Errors are swallowed.
    ''' </summary>
    Public Sub ResizeImageFileForHTML()

        Dim fi As IO.FileInfo

        Dim lNewFilePath As String = ""
        Try
            If m_filename <> "" Then
                Dim lFileLocation As Integer = (New LMUtilCOM10.CLMUtilClass()).GetFileLocation(m_filename)
                If lFileLocation = GFL_LOCAL Or lFileLocation = GFL_UNC Then


                    fi = New System.IO.FileInfo(m_filename)
                    Dim ext As String = fi.Extension.ToLower()

                    ' only change image files
                    If validExtensions.Contains(ext) Then

                        If m_filename.IndexOf(m_kernel.WebPath) >= 0 Then
                            lNewFilePath = m_filename
                        Else
                            Dim lExportStrategy As Integer = m_kernel.GetExportName(m_filename, lNewFilePath)
                            ' Export strategies 0 and 1 skip copying. Any other value creates the
                            ' folder and copies the file, overwriting a differing copy.
                            If lExportStrategy <> 0 And lExportStrategy <> 1 Then
                                fi = New System.IO.FileInfo(lNewFilePath)
                                IO.Directory.CreateDirectory(fi.DirectoryName)
                                Dim sendCopy As Boolean = False
                                If System.IO.File.Exists(m_filename) Then
                                    sendCopy = True
                                End If
                                If System.IO.File.Exists(lNewFilePath) Then
                                    If (m_vbh.CompareBinary(m_filename, lNewFilePath)) Then
                                        sendCopy = False
                                    End If
                                End If

                                If (sendCopy) Then
                                    IO.File.Copy(m_filename, lNewFilePath, True)
                                End If
                            End If
                        End If


                        ' Scaling needs an existing copy, a level other than ORIGINAL and an entry
                        ' in imgOutputSizes, which exists only in mobile mode.
                        If (System.IO.File.Exists(lNewFilePath) AndAlso m_imgOutputSize <> IMAGE_OUTPUT_SIZE.ORIGINAL AndAlso imgOutputSizes.ContainsKey(m_imgOutputSize)) Then
                            Dim scaleToDiagonalPx As Integer = imgOutputSizes(m_imgOutputSize)
                            Dim inputBmp As Bitmap = New Bitmap(lNewFilePath)
                            'The larger the diagonal, the better the resolution
                            Dim inputDiagonalPx As Integer = Math.Sqrt((inputBmp.Width ^ 2) + (inputBmp.Height ^ 2))
                            ' The scale factor makes the diagonal match the target. Example:
                            ' 3000x2000 has a diagonal of 3606 px, and MEDIUM_QUALITY (1024) gives
                            ' a factor of about 0.284 and an 852x568 result.
                            Dim ratioDiagonal As Double = scaleToDiagonalPx / inputDiagonalPx

                            ' Only factors between 0 and 1 are applied, so the picture is never
                            ' enlarged.
                            If ratioDiagonal < 1 And ratioDiagonal > 0 Then ' We can only get smaller, if the calculated output is longer than input, do not resize...

                                Dim width As Integer = inputBmp.Width * ratioDiagonal
                                Dim height As Integer = inputBmp.Height * ratioDiagonal
                                Dim outputBmp As Bitmap
                                Dim grafOutput As Graphics
                                outputBmp = New Bitmap(width, height)
                                grafOutput = Graphics.FromImage(outputBmp)
                                grafOutput.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic
                                grafOutput.DrawImage(inputBmp, New Rectangle(0, 0, width, height), New Rectangle(0, 0, inputBmp.Width, inputBmp.Height), GraphicsUnit.Pixel)
                                grafOutput.Dispose()
                                ' The source bitmap is disposed before Save, because a GDI+ bitmap
                                ' keeps its file open and Save may write over that same path.
                                inputBmp.Dispose()


                                Dim format As System.Drawing.Imaging.ImageFormat = System.Drawing.Imaging.ImageFormat.Png
                                Select Case ext
                                    Case ".jpg", ".jpeg"
                                        format = System.Drawing.Imaging.ImageFormat.Jpeg
                                    Case Else
                                        ext = ".png"
                                        format = System.Drawing.Imaging.ImageFormat.Png
                                End Select

                                ' The extension is replaced, so a non-JPEG copy is written next to
                                ' the export path as a .png file.
                                lNewFilePath = lNewFilePath.Substring(0, lNewFilePath.LastIndexOf(".")) & ext
                                outputBmp.Save(lNewFilePath, format)
                                outputBmp.Dispose()

                            Else
                                inputBmp.Dispose()
                            End If

                        End If
                    End If

                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The src of the exported image: a web address as it is, otherwise the exported copy's path
    ''' relative to WebPath, found as ResizeImageFileForHTML finds it. On a mobile page a much
    ''' larger picture is named by its resized copy. Without a file, masks give images/Name_gen_.png.
    ''' </summary>
    Public Function GetImageFilenameForHTML() As String
        Dim lNewFilePath As String = m_filename
        If m_filename = "" And m_masks.Count() > 0 Then
            ' A picture built from masks is the bitmap that ReGenerate draws, saved under a _gen_
            ' name as Load knows generated pictures.
            ReGenerate()
            lNewFilePath = IO.Path.Combine(m_kernel.WebPath, "images", ObjectName & "_gen_.png")
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(lNewFilePath))
            m_bmp.GetCopyBitmap().Save(lNewFilePath, Imaging.ImageFormat.Png)
        Else
            ' The HTTP check ignores case. An empty file name is returned as it is.
            If m_filename = "" Or m_filename.ToUpper().StartsWith("HTTP") Then Return m_filename
            ' GetExportName writes the export path into lNewFilePath. A file already under WebPath
            ' keeps its own path.
            If m_filename.IndexOf(m_kernel.WebPath) < 0 Then m_kernel.GetExportName(m_filename, lNewFilePath)
            ' In mobile mode the src may point to a smaller copy made by GenerateSmallerImage.
            If m_kernel.isjQueryMobileVersion() Then lNewFilePath = GenerateSmallerImage(lNewFilePath)
        End If
        ' Cuts everything up to and including WebPath, trims the leading slashes and uses forward
        ' slashes. Example: WebPath C:\site and C:\site\images\a.png give images/a.png.
        Return lNewFilePath.Substring(lNewFilePath.IndexOf(m_kernel.WebPath) + m_kernel.WebPath.Length).TrimStart("\"c, "/"c).Replace("\", "/")
    End Function

    ''' <summary>
    ''' Writes the opening markup. The popup div comes first when expand-on-click is set, then the
    ''' element's div with its img. The div stays open for ExportHTMLLayoutObjectNext to close.
    ''' </summary>
    Public Overrides Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Integer) As Boolean

        Dim filename As String = GetImageFilenameForHTML()

        If m_expandonclick Then
            fio.WriteString("<div id='" & userid & "PopUp'>")
            '' image 
            fio.WriteString("  <img id='" & userid & "PopUpInner' src='" & filename & "' alt='' />")
            fio.WriteString("</div>")
        End If

        If (m_kernel.isjQueryMobileVersion()) Then
            Dim linkTagStart As String = "", linkTagEnd As String = ""
            If (m_kernel.isjQueryMobileVersion()) Then
                Dim lbranch As CLMBranch = Nothing
                Dim link As String
                ' Branch 0 is the element's link. When it leads somewhere, the img is wrapped in
                ' an anchor with the branch's transition effect.
                m_objectwrp.GetBranch(0, lbranch)
                If (lbranch.IsBranchingSomewhere()) Then
                    link = lbranch.GetLinkToForjQuery()
                    linkTagStart = "<a href=""" & link & """ data-transition=""" & lbranch.jQEffect & """ >"
                    linkTagEnd = "</a>"
                End If
            End If


            Dim fullWidthClass = ""
            ' Full-width elements get a class naming their sizing mode. STRETCH and NONE get none.
            If (m_objectwrp.IsFullWidth) Then
                Select Case m_imageSizing
                    Case IMAGE_SIZING.BESTFIT
                        fullWidthClass = "class='img-full-width img-bestfit object-is-container'"
                        Exit Select
                    Case IMAGE_SIZING.ZOOM
                        fullWidthClass = "class='img-full-width img-zoom object-is-container'"
                        Exit Select
                    Case IMAGE_SIZING.MAXWIDTH
                        fullWidthClass = "class='img-full-width img-maxwidth object-is-container'"
                        Exit Select
                End Select
            End If

            fio.WriteString("<div id='" & userid & "' " & fullWidthClass & ">")
            ' The data attributes carry the picture's native size. The mobile path returns here,
            ' without frame markup.
            fio.WriteString("   " & linkTagStart & "<img id='" & userid & "Inner' src='" & filename & "' data-img-width='" & m_bmp.Width & "px' data-img-height='" & m_bmp.Height & "px' alt=""" & alt & """ />" & linkTagEnd)

            Return True
        End If


        If strFrameStart.Count() > 0 Then
            fio.WriteString("<div id='" & userid & "'>")
            fio.WriteString("    " & strFrameStart)
            fio.WriteString("       <img id='" & userid & "Inner' src='" & filename & "' alt=""" & alt & """ />")
            fio.WriteString("    " & strFrameEnd)
            ' Frame markup adds two indentation levels for the caller.
            tab = tab + 2
        Else
            fio.WriteString("<div id='" & userid & "'>")
            fio.WriteString("   <img id='" & userid & "Inner' src='" & filename & "' alt=""" & alt & """ />")
        End If

        Return True
    End Function

    Public Overrides Function ExportHTMLLayoutObjectNext(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameEnd As String, ByRef tab As Integer) As Boolean


        ' Closes the div opened by ExportHTMLLayoutObjectPre. With a frame, that method already
        ' wrote the frame end.
        fio.WriteString("</div>")

        Return True

    End Function

    Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean

        ' In desktop mode this registers a script object built by LMImage in the LMObjects list
        ' and looks up the element's tag when is.ns is set. In mobile mode the base parameters are
        ' written as they are.
        If Not m_kernel.isjQueryMobileVersion() Then
            'exports the generic DHTML methods
            fio.WriteString("LMObjects[objindex++] = LMImage(" & strBaseParam & ");")
            fio.WriteString("if(is.ns) " & userid & "=FindTagFromId('" & userid & "');")
        Else
            fio.WriteString(strBaseParam)
        End If

        'add the image specitics proprieties
        If (m_expandonclick) Then
            ' Defines the PopUp function that the OnClick action kept by
            ' ExpandPopupSyncroJavascript calls, opening at the stored popup size.
            fio.WriteString(ObjectName & ".PopUp=new Function(""LMImageOpenPopUp('" & userid & "'," & m_PopupW & "," & m_PopupH & ");"");")
        End If

        Return True
    End Function

    Public Overrides Function GetPresetName() As String
        Return "Img"
    End Function

    ''' <summary>
    ''' Fits the picture into the wrapper box, keeping its proportions, and resizes the bitmap in
    ''' memory to that size. The centering offset is dropped.
    ''' </summary>
    Public Sub ResizeBMPFromMemory()
        Dim x As Integer = 0, y As Integer = 0
        Dim w As Integer = m_objectwrp.w
        Dim h As Integer = m_objectwrp.h
        GetBestFitRectMobile(m_bmp.Width, m_bmp.Height, w, h, x, y, w, h)
        m_bmp.BitmapResize(w, h)
    End Sub

    Public Overrides Sub ReGenerate()

        Dim i As Integer, alpha As Double, red As Integer, green As Integer
        Dim blue As Integer, alpha_i As Integer

        ' For a file picture, an unloaded bitmap is reloaded. A loaded bitmap whose size differs
        ' from the box is reloaded from the file before resizing, so each resize starts from the
        ' original pixels.
        If m_filename <> "" Then
            If Not m_bmp.Active() Then
                m_bmp = New CBmp(m_filename)
                If (m_bmp.Width <> m_objectwrp.w) Or (m_bmp.Height <> m_objectwrp.h) Then
                    ResizeBMPFromMemory()
                End If
                Exit Sub
            End If
            If (m_bmp.Width <> m_objectwrp.w) Or (m_bmp.Height <> m_objectwrp.h) Then
                m_bmp.Clear()
                m_bmp = New CBmp(m_filename)
                ResizeBMPFromMemory()
            End If
            Exit Sub
        End If
        ' Without a file, the bitmap is cleared. It stays cleared when there are no masks.
        m_bmp.Clear()

        If m_masks.Count() = 0 Then
            Return
        End If

        For i = 0 To m_masks.Count() - 1
            ' Each mask's palette color is resolved into transparency and RGB before
            ' ApplyMaskColor builds the picture at the wrapper size from the masks and the source.
            m_kernel.FindColorInPalette(m_masks(i).maskcolor.name, alpha, red, green, blue, alpha_i, -1)
            m_masks(i).maskcolor.transparence = alpha
            m_masks(i).maskcolor.r = red
            m_masks(i).maskcolor.g = green
            m_masks(i).maskcolor.b = blue

        Next i

        m_bmp.ApplyMaskColor(m_objectwrp.w, m_objectwrp.h, m_masks, m_srcfilename)
    End Sub

    Public Overrides Function GetPropertyClass() As Object
        Return m_netcomclass
    End Function

    ''' <summary>
    ''' Returns the bare file name only for an existing local file. It is empty for no file, for a
    ''' web address or for a missing file. If FileInfo fails, the relative path is returned.
    ''' </summary>
    Public Overrides Function GetInfo() As String
        If m_filename = "" Then
            Return ""
        End If
        If m_filename.ToUpper().StartsWith("HTTP") Then
            Return ""
        End If

        If Not IO.File.Exists(m_filename) Then
            Return ""
        End If


        Try
            Dim fi As New System.IO.FileInfo(m_filename)
            Return fi.Name
        Catch ex As Exception
            Return m_kernel.FileToRelatifPath(m_filename)
        End Try
    End Function

    Public Overrides Sub CopyFrom(ByVal obj As KernelManageObject.CLMManageObject)
        ' Settings are copied one by one. m_masks copies the array reference, so both elements
        ' share one mask array. The wrapper, kernel and property object stay this instance's own.
        Dim source As OBJImg = CType(obj, OBJImg)

        m_filename = source.m_filename
        m_keepratio = source.m_keepratio
        m_expandonclick = source.m_expandonclick
        m_srcfilename = source.m_srcfilename
        m_PopupW = source.m_PopupW
        m_PopupH = source.m_PopupH
        m_masks = source.m_masks
        m_border_style = source.m_border_style
        m_border_thickness = source.m_border_thickness
        m_border_color = source.m_border_color
        m_border_radius_check = source.m_border_radius_check
        m_border_radius = source.m_border_radius
        m_shadow_check = source.m_shadow_check
        m_shadow_horizontal = source.m_shadow_horizontal
        m_shadow_vertical = source.m_shadow_vertical
        m_shadow_blur = source.m_shadow_blur
        m_shadowcolor = source.m_shadowcolor
        m_imageSizing = source.m_imageSizing
        m_imgOutputSize = source.m_imgOutputSize
        m_bmp = source.m_bmp
    End Sub

    ''' <summary>
    ''' Created at construction, so Active() can be called before any file or mask picture exists.
    ''' </summary>
    Public m_bmp As New CBmp
    Public m_bmpThumbnail As Bitmap
    ''' <summary>
    ''' Sets rect to the destination size fitted to the picture's proportions and centered from 0,0.
    ''' It keeps the full destination when keepratio is 0, when no picture can be loaded or when a
    ''' size is 0. Example: 1600x1200 into 800x800 gives 800x600 at Y 100.
    ''' </summary>
    Public Sub GetBmpBestFitRect(nDestWidth As Integer, nDestHeight As Integer, ByRef rect As Rectangle)
        Dim nSrcWidth, nSrcHeight As Integer

        rect.X = 0
        rect.Y = 0
        rect.Width = nDestWidth
        rect.Height = nDestHeight
        If m_keepratio = 0 Then
            Exit Sub
        End If
        If Not m_bmp.Active() Then
            ' Attempts to load the picture first so its size can be used. This can replace m_bmp.
            ReGenerate()
        End If

        If Not m_bmp.Active() Then
            Exit Sub
        End If

        nSrcWidth = m_bmp.Width
        nSrcHeight = m_bmp.Height
        If nSrcWidth = 0 Or nSrcHeight = 0 Or nDestWidth = 0 Or nDestHeight = 0 Then
            Exit Sub
        End If

        If nDestWidth / nSrcWidth = nDestHeight / nSrcHeight Then
            Exit Sub
        End If

        If nDestWidth / nSrcWidth > nDestHeight / nSrcHeight Then
            ' Height scaling
            rect.Width = Int(nDestHeight * nSrcWidth / nSrcHeight + 0.5)
            rect.X = Int((nDestWidth - rect.Width) / 2)
        Else
            'Width scaling
            rect.Height = Int(nDestWidth * nSrcHeight / nSrcWidth + 0.5)
            rect.Y = Int((nDestHeight - rect.Height) / 2)
        End If

    End Sub

    Public Overrides Sub SizeChange(ByRef xi As Integer, ByRef yi As Integer, ByRef wi As Integer, ByRef hi As Integer)

        ' In mobile mode, sizing follows m_imageSizing, so user resizes are not constrained here.
        If m_kernel.isjQueryMobileVersion() Then Exit Sub

        Dim rect As Rectangle

        If m_keepratio <> 1 Then
            Exit Sub
        End If

        ' With keepratio 1, the requested size snaps to the largest fit of the picture inside it.
        ' Example: a 600x400 picture dragged to 400x100 becomes 150x100. xi and yi are not
        ' changed.
        GetBmpBestFitRect(wi, hi, rect)
        If wi = rect.Width And hi = rect.Height Then
            Exit Sub
        End If

        wi = rect.Width
        hi = rect.Height

    End Sub

    Public Overrides Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        ' Defaults are 240x180 in desktop mode and 200x150 in mobile mode. An existing wrapper
        ' size wins when either of its sides is nonzero.
        If Not m_kernel.isjQueryMobileVersion() Then
            w = BASESIZE_WIDTH
            h = 180
        Else
            w = 200
            h = 150
        End If
        If (m_objectwrp.w <> 0 Or m_objectwrp.h <> 0) Then
            w = m_objectwrp.w
            h = m_objectwrp.h
        End If

    End Sub

    Public Overrides Function WantLink() As Integer
        Return 1
    End Function

    Public Overrides Function WantDefaultMouseEvents() As Boolean
        Return True
    End Function

    Public Overrides Function WantDefaultVisualActions() As Boolean
        Return True
    End Function

    Public Overrides Function WantDefaultControlBarActions() As Boolean
        Return False
    End Function

    Public Overrides Sub GetAnchorFlags(ByRef bMove As Boolean, ByRef bForceProportional As Boolean, ByRef bLeft As Boolean, ByRef bTop As Boolean, ByRef bRight As Boolean, ByRef bBottom As Boolean)
        bMove = True
        ' In desktop mode, proportional resizing follows keepratio, and all four sides may be
        ' dragged.
        bForceProportional = (m_keepratio <> 0)
        bLeft = True
        bRight = True
        bTop = True
        bBottom = True
        If Not m_kernel.isjQueryMobileVersion() Then
            Exit Sub
        End If
        ' In mobile mode, NONE allows no side to be dragged. MAXWIDTH allows only left and right,
        ' because its height follows its width.
        bForceProportional = False
        bLeft = (m_imageSizing <> IMAGE_SIZING.NONE)
        bRight = (m_imageSizing <> IMAGE_SIZING.NONE)
        bTop = ((m_imageSizing <> IMAGE_SIZING.MAXWIDTH) And (m_imageSizing <> IMAGE_SIZING.NONE))
        bBottom = ((m_imageSizing <> IMAGE_SIZING.MAXWIDTH) And (m_imageSizing <> IMAGE_SIZING.NONE))
    End Sub

    Public Overrides Sub ShowTabElement(ByVal tab As System.Windows.Forms.TabPage)
        Dim tabl As TabImage
        ' One TabImage per DLL name is cached in m_tabelems. Later calls reset the cached tab for
        ' this element.
        If Not m_tabelems.ContainsKey(m_objectwrp.dllname) Then
            tabl = New TabImage(Me, m_objectwrp)
            tabl.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
            tabl.ForeColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.WindowText)
            tabl.Init()
            m_tabelems.Add(m_objectwrp.dllname, tabl)
        Else
            tabl = CType(m_tabelems.Item(m_objectwrp.dllname), TabImage)
            tabl.Reset(Me, m_objectwrp)
        End If
        tab.Controls.Add(tabl)

    End Sub

    Public Overrides Sub SetTabOptions(ByVal tab As System.Object)

        tab.Init(m_objectwrp, "Img")
        tab.Visible = True

    End Sub

    Public Overrides Sub SetTabActions(ByVal tab As System.Object)
        Dim actions() As String, actdescr() As String
        m_objectwrp.GetEventsName(actions)
        m_objectwrp.GetEventsDescription(actdescr)
        tab.Init(m_objectwrp, "", True, True, actions, actdescr)
        tab.Visible = True
    End Sub

    Public Overrides Sub SetTabRollOver(ByVal tab As System.Object)
        tab.Init(m_objectwrp, "")
        tab.Visible = True
    End Sub

    Public Overrides Function GetTabLink(ByVal tab As System.Object) As System.Object

        Return tab

    End Function


    Public Overrides Sub SetTabPosition(ByVal tab As System.Object)
        Dim prop As Double
        ' With keepratio 1, the position tab also receives the width-to-height proportion from
        ' GetProp.
        If (Me.m_keepratio = 1) Then
            prop = GetProp()
            tab.InitTP(m_objectwrp, True, True, True, False, True, True, True, True, True, True, prop)
        Else
            tab.InitTP(m_objectwrp, True, True, True, False, True, True, True, True, True)
        End If
        tab.Visible = True
    End Sub
    Public Function GetProp() As Double
        Dim prop As Double
        ' Uses the picture's proportions when one is loaded, otherwise the wrapper's.
        If (m_bmp.Active) Then
            prop = m_bmp.Width / m_bmp.Height
        Else
            prop = m_objectwrp.w / m_objectwrp.h
        End If

        Return prop
    End Function

    Public Overrides Function SupportFileDropped(ByVal filename As String) As Boolean

        Dim fi As New IO.FileInfo(filename)
        ' The extension is lowercased and must match one of the listed ones exactly, so a name
        ' without an extension is refused. The list is wider than validExtensions, so other
        ' dropped formats are published without resizing.
        Dim ext As String = fi.Extension.ToLower()
        Dim stext As String = ".bmp,.cut,.dcx,.dcm,.dds,.exr,.fits,.fit,.ftx,.hdr,.icns,.ico,.cur,.iff,.iwi,.gif,.jpg,.jpe,.jpeg,.jp2,.lbm,.lif,.mdl,.pal,.pcd,.pcx,.pic,.png,.pbm,.pgm,.pnm,.pnm,.pix,.psd,.psp,.pxr,.raw,.rot,.sgi,.bw,.rgb,.rgba,.texture,.tga,.tif,.tpl,.utx,.wal,.vtf,.wdp,.hdp,.xpm"
        Dim extensions() As String = stext.Split(",")

        For Each supported In extensions
            If ext = supported Then
                Return True
            End If
        Next

        Return False
    End Function

    ''to keep compat entre v8 et 9 on doit recasser le json
    Protected Overrides Sub ApplyPropertyBagToObject(ByRef jsonDataContent As LitJson.JsonData)
        ''propertyBag link
        MyBase.ApplyPropertyBagToObject(jsonDataContent)

        ' A JSON imgFile other than "NULL" becomes an absolute path with backslashes. The bitmap
        ' is not reloaded here, and errors leave m_filename as it was.
        Try
            If (jsonDataContent.ContainsKey("imgFile") AndAlso CStr(jsonDataContent("imgFile")) <> "NULL") Then
                m_filename = m_kernel.FileToAbsolutePath(CStr(jsonDataContent("imgFile")))
                m_filename = m_filename.Replace("/", "\")
            End If
        Catch
        End Try

        If (jsonDataContent.ContainsKey("masks")) Then
            Dim tmpMasks() As CMask
            Dim masksJSON As LitJson.JsonData = jsonDataContent("masks")

            Try
                'Masks = "masks": [ {  "mskFile":"/modules-test/images/test5/gear.svg", "color":"ARGB:FFFFFFFF"  } ]
                If (masksJSON.Count > 0) Then
                    ' Each mask is looked up by its bare file name in the masks folder. Its color
                    ' name is resolved into RGB now; ReGenerate sets the transparency later.
                    ' m_masks is replaced only when the list is non-empty and every entry parsed.
                    ReDim tmpMasks(masksJSON.Count - 1)
                    Dim indexTmpMasks As Integer
                    For indexTmpMasks = 0 To tmpMasks.Length - 1
                        tmpMasks(indexTmpMasks) = New CMask()
                        Dim maskfile As String = masksJSON(indexTmpMasks)("mskFile").ToString()
                        tmpMasks(indexTmpMasks).filename = m_kernel.FileToAbsolutePath("./masks/" & System.IO.Path.GetFileName(maskfile))
                        Dim colorName As String = masksJSON(indexTmpMasks)("color").ToString()
                        Dim alpha As Double
                        Dim r As Integer, g As Integer, b As Integer, alpha_i As Integer
                        m_kernel.FindColorInPalette(colorName, alpha, r, g, b, alpha_i, 0)
                        tmpMasks(indexTmpMasks).maskcolor.r = r
                        tmpMasks(indexTmpMasks).maskcolor.g = g
                        tmpMasks(indexTmpMasks).maskcolor.b = b
                        tmpMasks(indexTmpMasks).maskcolor.name = colorName
                    Next
                    m_masks = tmpMasks
                End If
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' The numbers are saved as integers in Load and Save's second line, so they must keep their
    ''' values.
    ''' </summary>
    Public Enum IMAGE_SIZING
        NONE = 0
        BESTFIT = 1
        STRETCH = 2
        ZOOM = 3
        MAXWIDTH = 4
    End Enum

    ''' <summary>
    ''' Saved and loaded by name, and used as the keys of imgOutputSizes.
    ''' </summary>
    Public Enum IMAGE_OUTPUT_SIZE
        ORIGINAL = 0
        HIGH_QUALITY = 1
        MEDIUM_QUALITY = 2
        LOW_QUALITY = 3
    End Enum


    Private Const WM_SIZE As Integer = &H5      ' Size of the image has changed
    ''' <summary>
    ''' Locations returned by GetFileLocation for which ResizeImageFileForHTML handles the file.
    ''' </summary>
    Private Const GFL_LOCAL As Integer = 1      ' find only on disk
    Private Const GFL_UNC As Integer = 4        ' find only on disk, unconditionally

    ''' <summary>
    ''' Assigned in the constructor, before Init reads the thumbnail from it.
    ''' </summary>
    Private m_ResMan As Resources.ResourceManager

End Class
