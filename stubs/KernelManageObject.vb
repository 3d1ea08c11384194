' Stand-in for the editor's page-element base (KernelManageObject): what every element plug-in
' overrides, the CSS rule the editor writes for an element, and the editor's own property tabs.
Namespace KernelManageObject

    Public MustInherit Class CLMManageObject
        Public m_privateobjectwrp As Object
        Public SupportsApparition As Boolean
        Public SupportsFrame As Boolean
        ''' <summary>One tab per plug-in dll name, shared by all its elements.</summary>
        Public Shared m_tabelems As New Dictionary(Of String, Control)

        Public MustOverride Sub Init(ByVal objet As Object)
        Public MustOverride ReadOnly Property ObjectName() As String
        Public MustOverride Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean
        Public MustOverride Function SetPageMarkerTag() As String
        Public MustOverride Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
        Public MustOverride Sub PreSave()
        Public MustOverride Sub Draw(ByVal graf As Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer)
        Public MustOverride Sub DrawThumbnail(ByVal graf As Graphics, ByVal wi As Integer, ByVal hi As Integer)
        Public MustOverride Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Integer) As Boolean
        Public MustOverride Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        Public MustOverride Function GetPresetName() As String
        Public MustOverride Function GetPropertyClass() As Object
        Public MustOverride Function GetInfo() As String
        Public MustOverride Sub ShowTabElement(ByVal tab As TabPage)
        Public MustOverride Sub SetTabOptions(ByVal tab As Object)
        Public MustOverride Sub SetTabPosition(ByVal tab As Object)
        Public MustOverride Sub SetTabActions(ByVal tab As Object)
        Public MustOverride Sub CopyFrom(ByVal obj As CLMManageObject)
        Public MustOverride Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        Public MustOverride Function WantLink() As Integer
        Public MustOverride Function WantDefaultMouseEvents() As Boolean
        Public MustOverride Function WantDefaultControlBarActions() As Boolean
        Public MustOverride Function SupportFileDropped(ByVal filename As String) As Boolean

        ''' <summary>The element's own rule, then the plug-in's rules and the frame's.</summary>
        Public Overridable Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean
            fio.WriteString("#" & userid & "{position:absolute;left:" & x & "px;top:" & y & "px;width:" & w & "px;height:" & h & "px;z-index:" & zindex & ";visibility:" & IIf(visible, "visible", "hidden") & "}")
            fio.WriteString(strCSSObj)
            fio.WriteString(strCSSFrame)
            Return True
        End Function
    End Class

    Public Class CLMDrawMode
    End Class

    ''' <summary>The editor's options, position and actions tabs: shows what it was told.</summary>
    Public Class HostTab
        Inherits Label

        Public Sub Init(ByVal obj As LMHypKernelWrp11.CLMObject, ByVal name As String)
            Text = "Options of " & obj.objectname & ": " & name
        End Sub

        Public Sub InitTP(ByVal obj As LMHypKernelWrp11.CLMObject, ByVal ParamArray positions() As Boolean)
            Text = "Positions of " & obj.objectname & ": " & String.Join(" ", positions)
        End Sub
    End Class

End Namespace
