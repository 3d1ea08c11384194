''' <summary>
''' Base of the four players: keeps the kernel and the element, draws the element as the page
''' shows it, and holds what the exports write alike.
''' </summary>
Public MustInherit Class CTechnologie
    Protected m_kernel As LMHypKernelWrp11.CLMKernel
    Protected m_video As OBJFlv
    Protected m_bmpCB1 As Bitmap
    Protected m_bmpCB2 As Bitmap
    Protected m_bmpCB3 As Bitmap
    Protected m_panPreview As Panel

    Public Sub New(ByVal k As LMHypKernelWrp11.CLMKernel, ByVal v As OBJFlv)
        m_kernel = k
        m_video = v
    End Sub

    Public Overridable Sub PlayerCreate(ByVal p As Panel)
        m_panPreview = p
    End Sub

    Public Overridable Sub PlayerDestroy()
        If m_panPreview IsNot Nothing Then m_panPreview.Hide()
    End Sub

    Public MustOverride Sub PlayerLoadFile(ByVal filename As String)

    ''' <summary>
    ''' The video area, black unless the element overrides the background, and with the control
    ''' bar on, the player's bar along the bottom: CB1 left, CB3 right, CB2 stretched between.
    ''' </summary>
    Public Sub Draw(ByVal graf As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer)
        Dim hbar As Integer = 0
        If m_video.m_controlbar Then hbar = Math.Min(m_bmpCB1.Height, h)
        Dim bg As Color = Color.Black
        If m_video.m_overwritebggcolor Then bg = m_video.m_bgcolor
        Using brush As New SolidBrush(bg)
            graf.FillRectangle(brush, x, y, w, h - hbar)
        End Using
        If hbar = 0 Then Return
        graf.DrawImage(m_bmpCB2, x + m_bmpCB1.Width, y + h - hbar, w - m_bmpCB1.Width - m_bmpCB3.Width, hbar)
        graf.DrawImage(m_bmpCB1, x, y + h - hbar, m_bmpCB1.Width, hbar)
        graf.DrawImage(m_bmpCB3, x + w - m_bmpCB3.Width, y + h - hbar, m_bmpCB3.Width, hbar)
    End Sub

    Public MustOverride Function ExportHTMLLayoutObjectPre( _
        ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, _
        ByVal alt As String, ByVal userid As String) As Boolean

    Public MustOverride Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean

    ''' <summary>The embed fallback inside the object tags.</summary>
    Public Sub WriteEmbed(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal finv As String)
        fio.WriteString("   <embed name='" & userid & "Embed' src='" & finv & "' width='" & m_video.m_objectwrp.w & "' height='" & m_video.m_objectwrp.h & _
            "' autostart='" & LCase(m_video.m_autostart) & "' loop='" & LCase(m_video.m_loop) & "'></embed>")
    End Sub

    ''' <summary>
    ''' The exported file's address, with the same rules as the Flash and WMP exports: a name with
    ''' "/" or the WebPath stands, any other is mapped by GetExportName and copied there.
    ''' </summary>
    Protected Function ExportFileName(ByVal filename As String) As String
        Dim finv As String = filename
        If filename.IndexOf("/") < 0 And filename.IndexOf(m_kernel.WebPath) < 0 Then
            If m_kernel.GetExportName(filename, finv) = 2 Then
                IO.Directory.CreateDirectory(New IO.FileInfo(finv).DirectoryName)
                m_kernel.FCopyCheckDate(filename, finv)
            End If
        End If
        Return m_kernel.FileToRelatifPathWeb(finv)
    End Function

    ''' <summary>The script entry: strBaseParam, autostart flag, player name.</summary>
    Protected Function WriteScriptEntry(ByVal fio As KernFileIO.KernFileIO, ByVal strBaseParam As String, ByVal player As String) As Boolean
        fio.WriteString("LMObjects[objindex++] = LMVideoSound(" & strBaseParam & "," & LCase(m_video.m_autostart) & ",'" & player & "');")
        Return True
    End Function
End Class
