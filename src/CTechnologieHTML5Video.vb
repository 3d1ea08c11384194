''' <summary>
''' Exports an HTML5 video tag with one source for each format PreSave imports; the preview is
''' the Windows Media Player one.
''' </summary>
Public Class CTechnologieHTML5Video
    Inherits CTechnologieWMP

    ''' <summary>
    ''' Sets the three bitmaps that CTechnologie.Draw uses for the control bar; Draw reads CB1's
    ''' height and the widths of CB1 and CB3.
    ''' </summary>
    Public Sub New(ByVal k As LMHypKernelWrp11.CLMKernel, ByVal v As OBJFlv, ByVal resman As Resources.ResourceManager)
        MyBase.New(k, v, resman)
        m_bmpCB1 = resman.GetObject("HTML5CB1")
        m_bmpCB2 = resman.GetObject("HTML5CB2")
        m_bmpCB3 = resman.GetObject("HTML5CB3")
    End Sub

    Private Sub WriteSource(ByVal fio As KernFileIO.KernFileIO, ByVal filename As String)
        ' The MIME subtype is the lower-cased extension without its dot, so clip.WebM gives
        ' type='video/webm'.
        fio.WriteString("   <source src='" & ExportFileName(filename) & "' type='video/" & IO.Path.GetExtension(filename).TrimStart("."c).ToLower() & "'>")
    End Sub

    Public Overrides Function ExportHTMLLayoutObjectPre( _
        ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, _
        ByVal alt As String, ByVal userid As String) As Boolean
        fio.WriteString("<div id='" + userid + "'>")
        ' Count over the string's characters is non-zero only for a non-empty frame string.
        If strFrameStart.Count > 0 Then fio.WriteString(strFrameStart)
        Dim tag As String = "<video id='" & userid & "Inner' width='" & m_video.m_objectwrp.w & "' height='" & m_video.m_objectwrp.h & "'"
        If m_video.m_controlbar Then tag &= " controls"
        If m_video.m_autostart Then tag &= " autoplay"
        If m_video.m_loop Then tag &= " loop"
        fio.WriteString(tag & ">")
        ' A web address is written as the single source, which ExportFileName passes through
        ' unchanged.
        If m_video.m_filename.IndexOf("/") >= 0 Then
            WriteSource(fio, m_video.m_filename)
        Else
            ' The three sibling formats share the base name, for example clip.mp4 and clip.webm.
            For Each ext As String In New String() {".mp4", ".webm", ".ogg"}
                ' For C:\v\talk.mov the loop checks talk.mp4, talk.webm and talk.ogg in that
                ' order, and browsers try sources in the order written. The .mov itself never
                ' becomes a source, and with no sibling on disk the video tag has none.
                Dim sibling As String = IO.Path.ChangeExtension(m_video.m_filename, ext)
                If IO.File.Exists(sibling) Then WriteSource(fio, sibling)
            Next
        End If
        fio.WriteString("</video>")
        If strFrameEnd.Count > 0 Then fio.WriteString(strFrameEnd)
        fio.WriteString("</div>")
        Return True
    End Function

    Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        Return WriteScriptEntry(fio, strBaseParam, "HTML5Video")
    End Function
End Class
