''' <summary>
''' Exports QuickTime object markup; the preview is the Windows Media Player one.
''' </summary>
Public Class CTechnologieQT
    Inherits CTechnologieWMP

    ''' <summary>
    ''' Swaps in the QuickTime control-bar bitmaps that Draw lays along the bottom of the preview.
    ''' </summary>
    Public Sub New(ByVal k As LMHypKernelWrp11.CLMKernel, ByVal v As OBJFlv, ByVal resman As Resources.ResourceManager)
        MyBase.New(k, v, resman)
        m_bmpCB1 = resman.GetObject("QTCB1")
        m_bmpCB2 = resman.GetObject("QTCB2")
        m_bmpCB3 = resman.GetObject("QTCB3")
    End Sub

    ''' <summary>
    ''' objectTag is an unclosed opening tag: this adds the size and the closing "&gt;", then the
    ''' parameters, the embed fallback from WriteEmbed, and the end tag.
    ''' </summary>
    Private Sub WriteObject(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal objectTag As String, ByVal finv As String)
        fio.WriteString(objectTag)
        fio.WriteString("   width='" & m_video.m_objectwrp.w & "' height='" & m_video.m_objectwrp.h & "'>")
        fio.WriteString("   <param name='src' value='" & finv & "'>")
        fio.WriteString("   <param name='autoplay' value='" & LCase(m_video.m_autostart) & "'>")
        fio.WriteString("   <param name='controller' value='" & LCase(m_video.m_controlbar) & "'>")
        fio.WriteString("   <param name='loop' value='" & LCase(m_video.m_loop) & "'>")
        WriteEmbed(fio, userid, finv)
        fio.WriteString("   </object>")
    End Sub

    Public Overrides Function ExportHTMLLayoutObjectPre( _
        ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, _
        ByVal alt As String, ByVal userid As String) As Boolean
        fio.WriteString("<div id='" + userid + "'>")
        If strFrameStart.Count > 0 Then fio.WriteString(strFrameStart)
        ' Computed once, so the file is mapped, and copied when stale, only once for both object
        ' blocks.
        Dim finv As String = ExportFileName(m_video.m_filename)
        ' Other browsers read the first object, Internet Explorer the ActiveX one.
        fio.WriteString("<!--[if !IE]> <-->")
        WriteObject(fio, userid, "   <object ID='" & userid & "Inner' type='video/quicktime' data='" & finv & "'", finv)
        ' The first block sits between markers that other browsers read as closed comments and
        ' Internet Explorer reads as a condition it fails. The second block is seen only inside
        ' Internet Explorer's conditional comment.
        fio.WriteString("<!--> <![endif]-->")
        fio.WriteString("<!--[if IE]>")
        WriteObject(fio, userid, "   <object ID='" & userid & "Inner' classid='clsid:02BF25D5-8C17-4B23-BC80-D3488ABDDC6B' codebase='http://www.apple.com/qtactivex/qtplugin.cab'", finv)
        fio.WriteString("<![endif]-->")
        ' The frame end goes inside the div, mirroring the frame start written just after the div
        ' opens.
        If strFrameEnd.Count > 0 Then fio.WriteString(strFrameEnd)
        fio.WriteString("</div>")
        Return True
    End Function

    ''' <summary>
    ''' Only the player name differs from the HTML5 entry.
    ''' </summary>
    Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        Return WriteScriptEntry(fio, strBaseParam, "QT")
    End Function
End Class
