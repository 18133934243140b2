' Wraps a property descriptor so an image's AspectRatio property reports read-only whenever that
' image's keep-ratio setting is anything but DoNotKeep, while every other property keeps the
' read-only state the base class gives.
Imports LMWebCreatorKernelRes10
Public Class ObjectPropertyDescriptor
    Inherits GlobalizedBaseObjectPropertyDescriptor
    Public m_img As OBJImg

    ''' <summary>
    ''' The image is kept so IsReadOnly reads its keep-ratio setting afresh on each query rather
    ''' than once at construction.
    ''' </summary>
    Public Sub New(ByVal pd As System.ComponentModel.PropertyDescriptor, ByVal img As OBJImg)
        MyBase.New(pd)
        m_img = img
    End Sub

    Public Overrides ReadOnly Property IsReadOnly As Boolean
        Get
            'force read-only for AspectRatio property when KeepRatio personal property is set to True
            If Not Me.basePropertyDescriptor Is Nothing Then
                If Me.basePropertyDescriptor.Name = "AspectRatio" Then
                    Return m_img.m_keepratio <> enumImgKeepRatio.DoNotKeep
                Else
                    Return MyBase.IsReadOnly
                End If
            Else
                Return MyBase.IsReadOnly
            End If
        End Get
    End Property
End Class
