' Previews a video in a Windows Forms panel through a hosted Flash control, and exports the video
' as HTML object markup or as a DHTML script entry. PlayerLoadFile rebuilds the control through
' PlayerCreate. It copies lmplayer.swf beside the video and passes the video name as a query
' argument, and RemoveFile deletes that copy on the next load or in PlayerDestroy.
' ExportHTMLLayoutObjectPre resolves the video's web path and writes two object blocks that both
' take their shared params from WriteParam.
Imports System.IO
Imports AxShockwaveFlashObjects
Imports KernFileIO
Imports LMHypKernelWrp11
Imports System.Windows.Forms
Public Class CTechnologieVideoFlash
    Inherits CTechnologie
    ''' <summary>
    ''' Hands the kernel and video to the base class, then fills the three base-class bitmap fields
    ''' from the resource manager entries FVCB1, FVCB2 and FVCB3.
    ''' </summary>
    Public Sub New(ByVal k As LMHypKernelWrp11.CLMKernel, ByVal v As OBJFlv, ByVal resman As Resources.ResourceManager)
        MyBase.New(k, v)
        m_bmpCB1 = resman.GetObject("FVCB1")
        m_bmpCB2 = resman.GetObject("FVCB2")
        m_bmpCB3 = resman.GetObject("FVCB3")
    End Sub
    ''' <summary>
    ''' The copy of lmplayer.swf that PlayerLoadFile places next to the previewed video. RemoveFile
    ''' deletes it when the next video is loaded or the preview is destroyed.
    ''' </summary>
    Private fi_ToRemove As IO.FileInfo = Nothing
    ''' <summary>
    ''' Delete errors are ignored, and the field is cleared anyway, so a copy that could not be
    ''' deleted is not tried again.
    ''' </summary>
    Private Sub RemoveFile()
        If fi_ToRemove Is Nothing Then Return
        Try
            fi_ToRemove.Delete()
        Catch ex As Exception
        End Try
        fi_ToRemove = Nothing
    End Sub

    Private playerFlashVideo As AxShockwaveFlash
    Public Overrides Sub PlayerCreate(ByVal p As Panel)
        MyBase.PlayerCreate(p)
        ' This method has no early return. Every call disposes the previous player control, empties
        ' the panel and builds a new one.
        If playerFlashVideo IsNot Nothing Then playerFlashVideo.Dispose()
        m_panPreview.Controls.Clear()
        Try
            playerFlashVideo = New AxShockwaveFlash
            playerFlashVideo.Dock = DockStyle.Fill
            m_panPreview.Controls.Add(playerFlashVideo)
        Catch ex As Exception

        End Try
        m_panPreview.Show()
        Try
            Dim fi As New IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
            ' Loads the bare player from the executable's folder into level 0, with no file
            ' argument; if this fails, the control stays empty but the panel is still shown.
            playerFlashVideo.LoadMovie(0, fi.Directory.FullName + "\lmplayer.swf")
        Catch ex As Exception
        End Try
    End Sub
    Public Overrides Sub PlayerDestroy()
        If playerFlashVideo IsNot Nothing Then
            playerFlashVideo.Dispose()
            playerFlashVideo = Nothing
        End If
        playerFlashVideo = Nothing
        RemoveFile()
        MyBase.PlayerDestroy()
    End Sub
    Public Overrides Sub PlayerLoadFile(ByVal filename As String)
        ' Each load starts from a fresh player control, and the player copied for an earlier load
        ' is removed.
        PlayerCreate(m_panPreview)
        RemoveFile()
        Try
            ' An empty or missing file name leaves the fresh control with the bare player that
            ' PlayerCreate loaded, and no copy is made.
            If filename = "" Then Return
            If Not IO.File.Exists(filename) Then Return
        Catch ex As Exception
        End Try
        Dim fi As New IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
        Dim fi2 As New IO.FileInfo(filename)
        Dim fos As String = fi.Directory.FullName + "\lmplayer.swf"
        Dim fod As String = fi2.Directory.FullName + "\lmplayer.swf"
        ' The player is copied beside the video so that file= can be just the file name. A copy
        ' that throws, for example because the target already exists, is ignored, and only a copy
        ' made here is marked for deletion.
        Try
            IO.File.Copy(fos, fod)
            fi_ToRemove = New IO.FileInfo(fod)
        Catch ex As Exception
        End Try
        Try
            ' For example, C:\clips\a b.flv loads C:\clips\lmplayer.swf?file=a%20b.flv&autostart=true.
            playerFlashVideo.LoadMovie(0, fod + "?file=" + Uri.EscapeDataString(fi2.Name) + "&autostart=true")
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Called once for each object block of the export; full screen and script access are always
    ''' written, and menu follows the context menu flag.
    ''' </summary>
    Public Sub WriteParam(ByVal fio As KernFileIO.KernFileIO)
        If m_video.m_contextmenu = True Then
            fio.WriteString("   <param name=""menu"" value=""true"">")
        Else
            fio.WriteString("   <param name=""menu"" value=""false"">")
        End If
        fio.WriteString("   <param name=""allowfullscreen"" value=""True"">")
        fio.WriteString("   <param name=""allowscriptaccess"" value=""always"">")
        ' Only 0, 1 and 2 map to a quality; any other value writes no quality param at all.
        Select Case m_video.m_quality
            Case 0
                fio.WriteString("   <param name=""quality"" value=""Low"">")
            Case 1
                fio.WriteString("   <param name=""quality"" value=""Medium"">")
            Case 2
                fio.WriteString("   <param name=""quality"" value=""High"">")
        End Select
        If m_video.m_overwritebggcolor Then
            ' Each colour byte becomes two hex digits: R = 10 gives Hex "A", which is padded to
            ' "00A" and cut to "0A", so red 10, green 255, blue 0 writes #0AFF00.
            fio.WriteString("   <param name=""bgcolor"" value=""#" + Right("00" + Hex(m_video.m_bgcolor.R), 2) + Right("00" + Hex(m_video.m_bgcolor.G), 2) + Right("00" + Hex(m_video.m_bgcolor.B), 2) + """>")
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
            Dim fin As String = Me.m_kernel.WebPath + "lmplayer.swf"
            fin = Me.m_kernel.FileToRelatifPathWeb(fin)
            Dim Param As String
            Dim finv As String = ""
            If m_video.m_filename <> "" Then
                ' A name containing "/" is taken as ready to use, such as a web address, and so is
                ' a name containing the kernel's web path; both still go through
                ' FileToRelatifPathWeb below.
                If m_video.m_filename.IndexOf("/") >= 0 Then
                    finv = m_video.m_filename
                Else
                    If m_video.m_filename.IndexOf(m_kernel.WebPath) >= 0 Then
                        finv = m_video.m_filename
                    Else
                        ' GetExportName fills finv with the export target; only when it returns
                        ' something other than 0 or 1 is the target folder created and the video
                        ' copied there by FCopyCheckDate.
                        Dim exportKind As Integer = m_kernel.GetExportName(m_video.m_filename, finv)
                        If exportKind <> 0 And Not (exportKind = 1) Then
                            Dim fi As New IO.FileInfo(finv)
                            IO.Directory.CreateDirectory(fi.DirectoryName)
                            m_kernel.FCopyCheckDate(m_video.m_filename, finv)
                        End If
                    End If
                End If
                finv = m_kernel.FileToRelatifPathWeb(finv)
                ' A file in the web folder loses its leading "./"; a web address stands as it is.
                Param = fin + "?file=" + If(finv.StartsWith("./"), finv.Substring(2), finv)
            Else
                ' With no video the player still gets a file argument, the literal two single
                ' quotes.
                Param = fin + "?file=''"
            End If
            ' Options are appended in a fixed order: autostart on, control bar off and loop on
            ' give ...?file=a.flv&autostart=true&controlbar=false&repeat=always.
            If m_video.m_autostart Then
                Param += "&autostart=true"
            End If
            If m_video.m_controlbar = False Then
                Param += "&controlbar=false"
            End If
            If m_video.m_loop Then
                Param += "&repeat=always"
            End If
            ' Browsers other than Internet Explorer read this conditional comment as closed and
            ' parse the first block, while Internet Explorer parses only the second, so the id
            ' userid + "Inner" is seen once per browser.
            fio.WriteString("<!--[if !IE]> <-->")
            fio.WriteString("   <object ID='" + userid + "Inner' type='application/x-shockwave-flash' data='" + Param + "'")
            fio.WriteString("   pluginspage='http://www.macromedia.com/go/getflashplayer'")
            fio.WriteString("   width='" + CStr(w) + "'")
            fio.WriteString("   height='" + CStr(h) + "'>")
            WriteParam(fio)
            WriteEmbed(fio, userid, finv)
            fio.WriteString("   </object>")
            fio.WriteString("<!--> <![endif]-->")
            fio.WriteString("<!--[if IE]>")
            fio.WriteString("   <object ID='" + userid + "Inner' type='application/x-shockwave-flash' classid='clsid:d27cdb6e-ae6d-11cf-96b8-444553540000'")
            fio.WriteString("   codebase='http://fpdownload.macromedia.com/pub/shockwave/cabs/flash/swflash.cab'")
            fio.WriteString("   width='" + CStr(w) + "'")
            fio.WriteString("   height='" + CStr(h) + "'>")
            fio.WriteString("   <param name=""movie"" value=""" + Param + """>")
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
    ''' Writes one script line, for example strBaseParam "p" with autostart on gives
    ''' LMObjects[objindex++] = LMVideoSound(p,true,'VideoFlash');.
    ''' </summary>
    Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        Dim s As String = "LMObjects[objindex++] = LMVideoSound(" + strBaseParam + ","
        If Me.m_video.m_autostart Then
            s += "true,"
        Else
            s += "false,"
        End If
        s += "'VideoFlash');"
        fio.WriteString(s)
        Return True
    End Function
End Class
