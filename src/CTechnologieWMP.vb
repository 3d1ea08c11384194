' Previews a video with a hosted Windows Media Player control, and exports it as HTML object
' markup or a DHTML script entry. Unlike the Flash preview, one control is kept and reused.
' PlayerCreate builds it only once, PlayerLoadFile creates it on demand and then just sets its
' URL, and PlayerDestroy stops, removes and disposes it. ExportHTMLLayoutObjectPre resolves the
' video's export path as the Flash export does, and writes two object blocks that share
' WriteParam.
Imports System.IO
Imports KernFileIO
Imports LMHypKernelWrp11
Imports AxWMPLib
Imports System.Windows.Forms
Public Class CTechnologieWMP
    Inherits CTechnologie
    ''' <summary>
    ''' Same as the Flash constructor, but reads the resource entries WMPCB1, WMPCB2 and WMPCB3.
    ''' </summary>
    Public Sub New(ByVal k As LMHypKernelWrp11.CLMKernel, ByVal v As OBJFlv, ByVal resman As Resources.ResourceManager)
        MyBase.New(k, v)
        m_bmpCB1 = resman.GetObject("WMPCB1")
        m_bmpCB2 = resman.GetObject("WMPCB2")
        m_bmpCB3 = resman.GetObject("WMPCB3")
    End Sub

    Private playerWMP As AxWindowsMediaPlayer
    Public Overrides Sub PlayerCreate(ByVal p As Panel)
        ' Returns at once when a control exists, so repeated calls keep the current video and skip
        ' the base-class setup.
        If playerWMP IsNot Nothing Then Return
        MyBase.PlayerCreate(p)
        m_panPreview.Controls.Clear()
        Try
            playerWMP = New AxWindowsMediaPlayer
            playerWMP.Dock = DockStyle.Fill
            m_panPreview.Controls.Add(playerWMP)
        Catch ex As Exception
        End Try
        m_panPreview.Show()
    End Sub
    Public Overrides Sub PlayerDestroy()
        If Me.playerWMP IsNot Nothing Then
            Try
                ' Clearing the URL stops playback before the control is removed and disposed; a
                ' failure here does not halt the teardown.
                Me.playerWMP.URL = ""
            Catch ex As Exception
            End Try
            m_panPreview.Controls.Remove(Me.playerWMP)
            Me.playerWMP.Dispose()
            playerWMP = Nothing
        End If
        MyBase.PlayerDestroy()
    End Sub
    Public Overrides Sub PlayerLoadFile(ByVal filename As String)
        If playerWMP Is Nothing Then
            ' Without a preview panel there is nowhere to host a control, so nothing loads; after
            ' creation the control can still be Nothing if its construction threw.
            If Me.m_panPreview Is Nothing Then Return
            PlayerCreate(m_panPreview)
        End If
        If playerWMP Is Nothing Then Return
        Try
            ' Setting URL hands the file to the control; an empty or wrong name is passed through,
            ' and any exception is ignored.
            playerWMP.URL = filename
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Called once for each object block; loop writes PlayCount 9999, and the control bar flag
    ''' drives both ShowControls and uiMode, full or none.
    ''' </summary>
    Public Sub WriteParam(ByVal fio As KernFileIO.KernFileIO)
        fio.WriteString("   <param name='TransparentAtStart' value='false'>")
        fio.WriteString("   <param name='AnimationatStart' value='false'>")
        fio.WriteString("   <param name='ClickToPlay' value='true'>")
        fio.WriteString("   <param name='AutoSize' value='false'>")
        fio.WriteString("   <param name='windowlessVideo' value='true'>")
        If Me.m_video.m_loop Then
            fio.WriteString("   <param name='PlayCount' value='9999'>")
        End If
        If Me.m_video.m_autostart Then
            fio.WriteString("   <param name='AutoStart' value='true'>")
        Else
            fio.WriteString("   <param name='AutoStart' value='false'>")
        End If
        If Me.m_video.m_controlbar Then
            fio.WriteString("   <param name='ShowControls' value='true'>")
            fio.WriteString("   <param name='uiMode' value='full'>")
        Else
            fio.WriteString("   <param name='ShowControls' value='false'>")
            fio.WriteString("   <param name='uiMode' value='none'>")
        End If
        If Me.m_video.m_contextmenu = True Then
            fio.WriteString("   <param name='EnableContextMenu' value='true'>")
        Else
            fio.WriteString("   <param name='EnableContextMenu' value='false'>")
        End If
    End Sub
    Public Overrides Function ExportHTMLLayoutObjectPre( _
        ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, _
        ByVal alt As String, ByVal userid As String) As Boolean
        fio.WriteString("<div id='" + userid + "'>")
        If strFrameStart.Count > 0 Then fio.WriteString(strFrameStart)
        With m_video.m_objectwrp
            Dim w As Integer = .w
            Dim h As Integer = .h
            Dim finv As String = ""
            ' Unlike the Flash export, the relative path keeps any leading "./", and with no video
            ' finv stays empty, so the src and url params are written empty.
            If m_video.m_filename <> "" Then
                If m_video.m_filename.IndexOf("/") >= 0 Then
                    finv = m_video.m_filename
                Else
                    If m_video.m_filename.IndexOf(m_kernel.WebPath) >= 0 Then
                        finv = m_video.m_filename
                    Else
                        Dim exportKind As Integer = m_kernel.GetExportName(m_video.m_filename, finv)
                        If exportKind <> 0 And Not (exportKind = 1) Then
                            Dim fi As New IO.FileInfo(finv)
                            IO.Directory.CreateDirectory(fi.DirectoryName)
                            m_kernel.FCopyCheckDate(m_video.m_filename, finv)
                        End If
                    End If
                End If
                finv = m_kernel.FileToRelatifPathWeb(finv)
            End If
            fio.WriteString("<!--[if !IE]> <-->")
            fio.WriteString("   <object ID='" + userid + "Inner' type='application/x-ms-wmp'")
            fio.WriteString("   width='" + CStr(w) + "'")
            fio.WriteString("   height='" + CStr(h) + "'>")
            ' Browsers other than Internet Explorer take the source from the src param; the
            ' Internet Explorer block below uses the url param instead.
            fio.WriteString("   <param name='src' value='" + finv + "'>")
            WriteParam(fio)
            WriteEmbed(fio, userid, finv)
            fio.WriteString("   </object>")
            fio.WriteString("<!--> <![endif]-->")
            fio.WriteString("<!--[if IE]>")
            fio.WriteString("   <object ID='" + userid + "Inner' type='video/x-ms-wmv' classid='CLSID:6BF52A52-394A-11D3-B153-00C04F79FAA6'")
            fio.WriteString("   width='" + CStr(w) + "'")
            fio.WriteString("   height='" + CStr(h) + "'>")
            fio.WriteString("   <param name='url' value='" + finv + "'>")
            WriteParam(fio)
            WriteEmbed(fio, userid, finv)
            fio.WriteString("   </object>")
            fio.WriteString("<![endif]-->")
        End With
        If strFrameEnd.Count > 0 Then fio.WriteString(strFrameEnd)
        fio.WriteString("</div>")
        Return True
    End Function
    ''' <summary>
    ''' Same script line as the Flash export but ending in 'WMP', for example
    ''' LMVideoSound(p,false,'WMP'); when autostart is off.
    ''' </summary>
    Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        Dim s As String = "LMObjects[objindex++] = LMVideoSound(" + strBaseParam + ","
        If Me.m_video.m_autostart Then
            s += "true,"
        Else
            s += "false,"
        End If
        s += "'WMP');"
        fio.WriteString(s)
        Return True
    End Function
End Class
