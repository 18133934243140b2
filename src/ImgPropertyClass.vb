Imports System.ComponentModel
Imports LMHypKernelWrp10

Public Enum enumImgKeepRatio
    DoNotKeep = 0
    Keep = 1
End Enum

''' <summary>
''' The object that GetPropertyClass hands to the host's property grid. Each property is described
''' through ObjectPropertyDescriptor, which keeps AspectRatio read-only while the ratio is kept.
''' </summary>
Public Class ImgPropertyClass
    Implements ICustomTypeDescriptor

    ''' <summary>
    ''' Of these three references, the fields are fixed in the constructor and never reassigned;
    ''' m_objwrp supplies the name and the size, and m_img holds the picture settings.
    ''' </summary>
    Private m_objwrp As CLMObject
    Private m_img As OBJImg
    Private m_kernel As CLMKernel

    ''' <summary>
    ''' GetKernel fills m_kernel through its ByRef argument, so every setter below can use the
    ''' kernel; a Nothing obj throws NullReferenceException here.
    ''' </summary>
    Public Sub New(ByVal obj As CLMObject, ByVal img As OBJImg)
        m_objwrp = obj
        m_img = img
        m_objwrp.GetKernel(m_kernel)
    End Sub

    Public Property Filename() As String
        Get
            Return m_img.Filename
        End Get
        Set(ByVal Value As String)
            ' Each setter here keeps one order: record an undo step for the wrapper, change the
            ' value, then report the change under the element's name.
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_img.Filename = Value
            m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        End Set
    End Property

    ''' <summary>
    ''' Storing the flag does not touch the width or the height; the AspectRatio setter below does
    ''' not read it either.
    ''' </summary>
    Public Property KeepRatio() As enumImgKeepRatio
        Get
            Return m_img.m_keepratio
        End Get
        Set(ByVal Value As enumImgKeepRatio)
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_img.m_keepratio = Value
            m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        End Set
    End Property

    ''' <summary>
    ''' The element's width over its height; a new ratio changes the height.
    ''' </summary>
    Public Property AspectRatio() As Double
        Get
            ' VB "/" divides as Double even for Integer fields, so w 300 and h 200 give 1.5, and h
            ' 0 gives infinity or NaN rather than an exception.
            Return m_objwrp.w / m_objwrp.h
        End Get
        Set(ByVal Value As Double)
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            ' The width stays; the height is rounded half up. For example, w 300 and ratio 1.6
            ' give 187.5 + 0.5, so h becomes 188. A ratio of 0 gives an infinite quotient, and
            ' storing it in the Integer h throws OverflowException.
            m_objwrp.h = Int(m_objwrp.w / Value + 0.5)
            ' The size changed, not a stored property, so the size notice is raised.
            m_kernel.ReflectSizeChange(m_objwrp.objectname)
        End Set
    End Property

    ''' <summary>
    ''' The True argument asks for the plain reflected properties and skips this
    ''' ICustomTypeDescriptor; without it, TypeDescriptor would call this method again without end.
    ''' Each reflected property is wrapped together with m_img.
    ''' </summary>
    Public Function GetProperties(ByVal attributes() As Attribute) As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Dim props As New PropertyDescriptorCollection(Nothing)
        For Each pd As PropertyDescriptor In TypeDescriptor.GetProperties(Me, attributes, True)
            props.Add(New ObjectPropertyDescriptor(pd, m_img))
        Next
        Return props
    End Function

    ''' <summary>
    ''' Nothing means no attribute filter, so Filename, KeepRatio and AspectRatio are all returned
    ''' wrapped.
    ''' </summary>
    Public Function GetProperties() As PropertyDescriptorCollection Implements ICustomTypeDescriptor.GetProperties
        Return GetProperties(Nothing)
    End Function

    ''' <summary>
    ''' These members forward to TypeDescriptor with True for the same reason: to get the default
    ''' reflected answer without re-entering this class.
    ''' </summary>
    Public Function GetAttributes() As AttributeCollection Implements ICustomTypeDescriptor.GetAttributes
        Return TypeDescriptor.GetAttributes(Me, True)
    End Function

    Public Function GetClassName() As String Implements ICustomTypeDescriptor.GetClassName
        Return TypeDescriptor.GetClassName(Me, True)
    End Function

    Public Function GetComponentName() As String Implements ICustomTypeDescriptor.GetComponentName
        Return TypeDescriptor.GetComponentName(Me, True)
    End Function

    Public Function GetConverter() As TypeConverter Implements ICustomTypeDescriptor.GetConverter
        Return TypeDescriptor.GetConverter(Me, True)
    End Function

    Public Function GetDefaultEvent() As EventDescriptor Implements ICustomTypeDescriptor.GetDefaultEvent
        Return TypeDescriptor.GetDefaultEvent(Me, True)
    End Function

    Public Function GetDefaultProperty() As PropertyDescriptor Implements ICustomTypeDescriptor.GetDefaultProperty
        Return TypeDescriptor.GetDefaultProperty(Me, True)
    End Function

    Public Function GetEditor(ByVal editorBaseType As Type) As Object Implements ICustomTypeDescriptor.GetEditor
        Return TypeDescriptor.GetEditor(Me, editorBaseType, True)
    End Function

    Public Function GetEvents(ByVal attributes() As Attribute) As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, attributes, True)
    End Function

    Public Function GetEvents() As EventDescriptorCollection Implements ICustomTypeDescriptor.GetEvents
        Return TypeDescriptor.GetEvents(Me, True)
    End Function

    ''' <summary>
    ''' The reflected descriptors read and write ImgPropertyClass members, so the owner handed to
    ''' them has to be this instance.
    ''' </summary>
    Public Function GetPropertyOwner(ByVal pd As PropertyDescriptor) As Object Implements ICustomTypeDescriptor.GetPropertyOwner
        Return Me
    End Function
End Class
