' Stand-in for the host editor's kernel: the base class of every page element.
Imports LMHypKernelWrp10

Namespace KernelManageObject

    Public MustInherit Class CLMManageObject

        Public m_privateobjectwrp As Object
        ' Property tabs already built, keyed by the element's dll name.
        Public m_tabelems As New Dictionary(Of String, Object)
        Public SupportsAlternate As Boolean
        Public SupportsApparition As Boolean
        Public SupportsFrame As Boolean

        Public Overridable Sub Init(ByVal objet As Object)
            m_privateobjectwrp = objet
        End Sub

        Public Overridable ReadOnly Property ObjectName() As String
            Get
                Return ""
            End Get
        End Property

        Public Overridable Function OnActivated() As Boolean
            Return False
        End Function

        Public Overridable Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean
            Return False
        End Function

        Public Overridable Function SetPageMarkerTag() As String
            Return ""
        End Function

        Public Overridable Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
            Return False
        End Function

        Public Overridable Sub PreSave()
        End Sub

        ' Writes the element's CSS rule, then the frame's rule when there is one.
        Public Overridable Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean
            fio.WriteString(strCSSObj)
            If strCSSFrame <> "" Then fio.WriteString(strCSSFrame)
            Return True
        End Function

        Public Overridable Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Integer) As Boolean
            Return False
        End Function

        Public Overridable Function ExportHTMLLayoutObjectNext(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameEnd As String, ByRef tab As Integer) As Boolean
            Return False
        End Function

        Public Overridable Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
            Return False
        End Function

        Public Overridable Function GetPresetName() As String
            Return ""
        End Function

        Public Overridable Sub ReGenerate()
        End Sub

        Public Overridable Function GetPropertyClass() As Object
            Return Nothing
        End Function

        Public Overridable Function GetInfo() As String
            Return ""
        End Function

        Public Overridable Sub CopyFrom(ByVal obj As CLMManageObject)
        End Sub

        Public Overridable Sub SizeChange(ByRef xi As Integer, ByRef yi As Integer, ByRef wi As Integer, ByRef hi As Integer)
        End Sub

        Public Overridable Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        End Sub

        Public Overridable Function WantLink() As Integer
            Return 0
        End Function

        Public Overridable Function WantDefaultMouseEvents() As Boolean
            Return False
        End Function

        Public Overridable Function WantDefaultVisualActions() As Boolean
            Return False
        End Function

        Public Overridable Function WantDefaultControlBarActions() As Boolean
            Return False
        End Function

        Public Overridable Sub GetAnchorFlags(ByRef bMove As Boolean, ByRef bForceProportional As Boolean, ByRef bLeft As Boolean, ByRef bTop As Boolean, ByRef bRight As Boolean, ByRef bBottom As Boolean)
        End Sub

        Public Overridable Sub ShowTabElement(ByVal tab As TabPage)
        End Sub

        Public Overridable Sub SetTabOptions(ByVal tab As Object)
        End Sub

        Public Overridable Sub SetTabActions(ByVal tab As Object)
        End Sub

        Public Overridable Sub SetTabRollOver(ByVal tab As Object)
        End Sub

        Public Overridable Sub SetTabPosition(ByVal tab As Object)
        End Sub

        Public Overridable Function GetTabLink(ByVal tab As Object) As Object
            Return Nothing
        End Function

        Public Overridable Function SupportFileDropped(ByVal filename As String) As Boolean
            Return False
        End Function

        Public Overridable Sub Draw(ByVal graf As Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer)
        End Sub

        Public Overridable Sub DrawThumbnail(ByVal graf As Graphics, ByVal wi As Integer, ByVal hi As Integer)
        End Sub

        ' Applies the common keys of a property bag (position and size) to the element wrapper.
        Protected Overridable Sub ApplyPropertyBagToObject(ByRef jsonDataContent As LitJson.JsonData)
            Dim wrp As CLMObject = CType(m_privateobjectwrp, CLMObject)
            If wrp Is Nothing OrElse jsonDataContent Is Nothing OrElse Not jsonDataContent.IsObject Then Exit Sub
            If jsonDataContent.ContainsKey("x") Then wrp.x = CInt(jsonDataContent("x").ToString())
            If jsonDataContent.ContainsKey("y") Then wrp.y = CInt(jsonDataContent("y").ToString())
            If jsonDataContent.ContainsKey("w") Then wrp.w = CInt(jsonDataContent("w").ToString())
            If jsonDataContent.ContainsKey("h") Then wrp.h = CInt(jsonDataContent("h").ToString())
        End Sub

        ' The host's way into the protected property-bag handler.
        Public Sub ApplyPropertyBag(ByVal json As String)
            ApplyPropertyBagToObject(LitJson.JsonMapper.ToObject(json))
        End Sub

        Public Sub GetPadding(ByRef top As Integer, ByRef right As Integer, ByRef left As Integer, ByRef bottom As Integer)
            Dim wrp As CLMObject = CType(m_privateobjectwrp, CLMObject)
            top = wrp.padding_top
            right = wrp.padding_right
            left = wrp.padding_left
            bottom = wrp.padding_bottom
        End Sub

        ' Merges declarations into every "selector {a:b;c:d;}" rule of strCSSObj: a property already
        ' there gets the new value, the others are appended; properties in removed are dropped.
        Public Function updateStrCSSObj(ByVal strCSSObj As String, ByVal declarations As Dictionary(Of String, String), ByVal removed As ICollection(Of String)) As String
            Dim sb As New Text.StringBuilder()
            Dim pos As Integer = 0
            Do
                Dim openAt As Integer = strCSSObj.IndexOf("{"c, pos)
                If openAt < 0 Then Exit Do
                Dim closeAt As Integer = strCSSObj.IndexOf("}"c, openAt)
                If closeAt < 0 Then Exit Do
                sb.Append(strCSSObj, pos, openAt + 1 - pos)

                Dim done As New List(Of String)
                Dim kept As New List(Of String)
                For Each decl As String In strCSSObj.Substring(openAt + 1, closeAt - openAt - 1).Split(";"c)
                    If decl.Trim() = "" Then Continue For
                    Dim colon As Integer = decl.IndexOf(":"c)
                    Dim prop As String = If(colon < 0, decl, decl.Substring(0, colon)).Trim()
                    If removed IsNot Nothing AndAlso removed.Contains(prop) Then Continue For
                    If declarations IsNot Nothing AndAlso declarations.ContainsKey(prop) Then
                        kept.Add(prop & ":" & declarations(prop))
                        done.Add(prop)
                    Else
                        kept.Add(decl)
                    End If
                Next
                If declarations IsNot Nothing Then
                    For Each kv In declarations
                        If done.Contains(kv.Key) Then Continue For
                        If removed IsNot Nothing AndAlso removed.Contains(kv.Key) Then Continue For
                        kept.Add(kv.Key & ":" & kv.Value)
                    Next
                End If
                For Each decl As String In kept
                    sb.Append(decl).Append(";"c)
                Next
                sb.Append("}"c)
                pos = closeAt + 1
            Loop
            sb.Append(strCSSObj.Substring(pos))
            Return sb.ToString()
        End Function

    End Class

End Namespace
