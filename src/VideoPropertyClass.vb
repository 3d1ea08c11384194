' Adapts a kernel object and its manager-side video for property editing: the constructor stores
' the object in the base class and keeps the manager as an OBJFlv, and the region shadows four
' inherited properties with non-browsable read-only copies that just return the base values, so a
' property grid shows none of them.
Imports LMHypKernelWrp11.CLMGeneObject
Imports KernelManageObject.CLMManageObject
Imports KernelManageObject.CLMDrawMode
Imports LMUtilRes11.MessagesModel

Public Class VideoPropertyClass
    Inherits LMWebCreatorKernelRes11.ClassBasePropertiesObject

    Public m_video As OBJFlv=Nothing 'Reference sur l'objet sous sa fome manager

    ''' <summary>
    ''' GetType gives the runtime type, so a subclass in another assembly would look for
    ''' BrisaRo.strings there.
    ''' </summary>
    Public m_ResMan As New System.Resources.ResourceManager("BrisaRo.strings", MyBase.GetType().Assembly)

    Public Sub New(ByVal objet As LMHypKernelWrp11.CLMObject, ByVal manobjet As KernelManageObject.CLMManageObject)
        MyBase.SetObjectBase(objet)
        ' CType raises InvalidCastException when manobjet is another manager type; Nothing passes
        ' through and leaves m_video Nothing.
        m_video = CType(manobjet, OBJFlv)
    End Sub

#Region "Base - Non visible (Utilisé dans d'autres modules)"
    '------------------------------------------------------------------------
    'Aucune propriété Base ne doit être visible
    '------------------------------------------------------------------------

    <System.ComponentModel.Browsable(False)> _
    Public Overloads ReadOnly Property Link() As LMWebCreatorKernelRes11.CLink
        Get
            Return MyBase.Link
        End Get
    End Property
    ''' <summary>
    ''' Overloads hides by signature only, so code holding a base-class reference still reaches the
    ''' base member.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Overloads ReadOnly Property ToolTip() As String
        Get
            Return MyBase.ToolTip
        End Get
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Overloads ReadOnly Property RollOver() As String
        Get
            Return MyBase.RollOver
        End Get
    End Property
    <System.ComponentModel.Browsable(False)> _
    Public Overloads ReadOnly Property Event_Action() As String
        Get
            Return MyBase.Event_Action
        End Get
    End Property
#End Region

End Class
