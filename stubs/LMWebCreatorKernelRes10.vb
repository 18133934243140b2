' Stand-in for the host editor's shared controls: palette colour picker, name box, position tab,
' and the base property descriptor.
Imports System.ComponentModel
Imports LMHypKernelWrp10

Namespace LMWebCreatorKernelRes10

    ' Picks a colour by palette name; "..." edits the selected palette colour.
    Public Class UCLibColorCombo
        Inherits UserControl

        Public Event SettingChanged()
        Public Event BeginPaletteChanged()
        Public Event EndPaletteChanged()

        Public Property CheckBoxTrans As Boolean
        Public Property HideTrans As Boolean
        Public Property NoPalette As Boolean
        Public Property ComboOffsetX As Integer
        Public Property LabelOffsetX As Integer

        Private WithEvents m_combo As New ComboBox
        Private WithEvents m_button As New Button
        Private m_couleur As String = ""
        Private m_filling As Boolean

        Sub New()
            m_combo.DropDownStyle = ComboBoxStyle.DropDownList
            m_combo.Dock = DockStyle.Fill
            m_button.Text = "..."
            m_button.Width = 24
            m_button.Dock = DockStyle.Right
            Controls.Add(m_combo)
            Controls.Add(m_button)
            Height = m_combo.Height
            RefreshColors()
        End Sub

        ' A palette name or "ARGB:AARRGGBB"; setting it selects it without raising SettingChanged.
        Public Property Couleur As String
            Get
                Return m_couleur
            End Get
            Set(ByVal value As String)
                m_couleur = If(value, "")
                RefreshColors()
            End Set
        End Property

        ' Refills the list from the palette (plus the current colour when it is not a palette name).
        Public Sub RefreshColors()
            m_filling = True
            m_combo.Items.Clear()
            For Each name As String In CLMKernel.Palette.Keys
                m_combo.Items.Add(name)
            Next
            If m_couleur <> "" AndAlso Not m_combo.Items.Contains(m_couleur) Then m_combo.Items.Add(m_couleur)
            m_combo.SelectedItem = If(m_couleur = "", Nothing, m_couleur)
            m_filling = False
        End Sub

        Private Sub m_combo_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_combo.SelectedIndexChanged
            If m_filling OrElse m_combo.SelectedItem Is Nothing Then Exit Sub
            m_couleur = CStr(m_combo.SelectedItem)
            RaiseEvent SettingChanged()
        End Sub

        Private Sub m_button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles m_button.Click
            If Not CLMKernel.Palette.ContainsKey(m_couleur) Then Exit Sub
            Using dlg As New ColorDialog()
                dlg.Color = CLMKernel.Palette(m_couleur)
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
                RaiseEvent BeginPaletteChanged()
                CLMKernel.Palette(m_couleur) = dlg.Color
                RaiseEvent EndPaletteChanged()
            End Using
        End Sub

    End Class

    Public Class UCManageNameAndAlt
        Inherits UserControl
    End Class

    ' A property descriptor that hands every member to the descriptor it wraps.
    Public Class GlobalizedBaseObjectPropertyDescriptor
        Inherits PropertyDescriptor

        Protected basePropertyDescriptor As PropertyDescriptor

        Sub New(ByVal basePropertyDescriptor As PropertyDescriptor)
            MyBase.New(basePropertyDescriptor)
            Me.basePropertyDescriptor = basePropertyDescriptor
        End Sub

        Public Overrides ReadOnly Property ComponentType As Type
            Get
                Return basePropertyDescriptor.ComponentType
            End Get
        End Property

        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return basePropertyDescriptor.IsReadOnly
            End Get
        End Property

        Public Overrides ReadOnly Property PropertyType As Type
            Get
                Return basePropertyDescriptor.PropertyType
            End Get
        End Property

        Public Overrides ReadOnly Property DisplayName As String
            Get
                Return basePropertyDescriptor.DisplayName
            End Get
        End Property

        Public Overrides ReadOnly Property Description As String
            Get
                Return basePropertyDescriptor.Description
            End Get
        End Property

        Public Overrides Function CanResetValue(ByVal component As Object) As Boolean
            Return basePropertyDescriptor.CanResetValue(component)
        End Function

        Public Overrides Function GetValue(ByVal component As Object) As Object
            Return basePropertyDescriptor.GetValue(component)
        End Function

        Public Overrides Sub ResetValue(ByVal component As Object)
            basePropertyDescriptor.ResetValue(component)
        End Sub

        Public Overrides Sub SetValue(ByVal component As Object, ByVal value As Object)
            basePropertyDescriptor.SetValue(component, value)
        End Sub

        Public Overrides Function ShouldSerializeValue(ByVal component As Object) As Boolean
            Return basePropertyDescriptor.ShouldSerializeValue(component)
        End Function

    End Class

    ' The position tab: shows x, y and the ratio, and edits w and h (linked when proportional).
    Public Class LMTabPosition
        Inherits UserControl

        Public m_propWsurH As Double
        Public m_proportionnal As Boolean

        Private m_obj As CLMObject
        Private m_loading As Boolean
        Private m_lblPos As New Label With {.Left = 8, .Top = 8, .AutoSize = True}
        Private m_lblRatio As New Label With {.Left = 8, .Top = 64, .AutoSize = True}
        Private WithEvents m_numW As New NumericUpDown With {.Left = 8, .Top = 32, .Width = 70, .Maximum = 100000}
        Private WithEvents m_numH As New NumericUpDown With {.Left = 88, .Top = 32, .Width = 70, .Maximum = 100000}

        Sub New()
            Controls.AddRange(New Control() {m_lblPos, m_numW, m_numH, m_lblRatio})
        End Sub

        Public Sub InitTP(ByVal obj As CLMObject, ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal b3 As Boolean, ByVal b4 As Boolean, ByVal b5 As Boolean, ByVal b6 As Boolean, ByVal b7 As Boolean, ByVal b8 As Boolean, ByVal b9 As Boolean, Optional ByVal proportionnal As Boolean = False, Optional ByVal propWsurH As Double = 0)
            m_obj = obj
            m_proportionnal = proportionnal
            m_propWsurH = propWsurH
            ShowValues()
        End Sub

        Private Sub ShowValues()
            m_loading = True
            m_lblPos.Text = "x " & m_obj.x & "  y " & m_obj.y
            m_numW.Value = Math.Max(0, Math.Min(100000, m_obj.w))
            m_numH.Value = Math.Max(0, Math.Min(100000, m_obj.h))
            m_lblRatio.Text = "w/h " & m_propWsurH.ToString("0.###")
            m_loading = False
        End Sub

        Private Sub SizeEdited(ByVal widthEdited As Boolean)
            If m_loading OrElse m_obj Is Nothing Then Exit Sub
            m_obj.w = CInt(m_numW.Value)
            m_obj.h = CInt(m_numH.Value)
            If m_proportionnal AndAlso m_propWsurH > 0 Then
                If widthEdited Then m_obj.h = CInt(m_obj.w / m_propWsurH) Else m_obj.w = CInt(m_obj.h * m_propWsurH)
            End If
            ShowValues()
            Dim k As CLMKernel = Nothing
            m_obj.GetKernel(k)
            k.ReflectSizeChange(m_obj.objectname)
        End Sub

        Private Sub m_numW_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_numW.ValueChanged
            SizeEdited(True)
        End Sub

        Private Sub m_numH_ValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_numH.ValueChanged
            SizeEdited(False)
        End Sub

    End Class

End Namespace
