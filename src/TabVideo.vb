' Edits a video object's settings: which player technology shows it, the media file or URL, and
' the playback flags. The constructor reads the kernel and the application language, and Init
' fills the controls from the OBJFlv fields once. m_blnInitDone makes every change handler ignore
' events fired while the controls are being filled. Each later user edit pushes an undo snapshot
' of the object, writes the OBJFlv field and then calls ReflectPropertyChange with the object
' name. Preview players are built in panPreview through CreateTechnologieObject and PlayerCreate,
' Finish destroys the current one, and Reset rebinds the tab to another object and reruns Init.
Imports System.Windows.Forms
Imports LMWebCreatorCommon
Public Class TabVideo

    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Kernel object being edited; its objectname is passed to every ReflectPropertyChange call,
    ''' and it is the object given to every PushUndoModifyObject call.
    ''' </summary>
    Public m_objwrp As LMHypKernelWrp11.CLMObject
    ''' <summary>
    ''' Holds the edited settings and the current preview player in m_technologieObject, which is
    ''' replaced each time a player technology is chosen.
    ''' </summary>
    Public m_video As OBJFlv
    Public m_kernel As LMHypKernelWrp11.CLMKernel
    ''' <summary>
    ''' First part of the application language; slang below holds the part after the dash.
    ''' </summary>
    Public lang As String
    Public slang As String
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    '
    ' Constructor
    '
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    Public Sub New(ByVal objmanage As OBJFlv, ByVal obj As LMHypKernelWrp11.CLMObject)
        MyBase.New()
        m_video = objmanage
        m_objwrp = obj
        ' GetKernel fills m_kernel here, so this must come before the language query on the next
        ' lines.
        m_objwrp.GetKernel(m_kernel)
        Dim sLangue, langParts() As String
        m_kernel.GetAppliactionLanguage(sLangue)
        ' The application language must contain a dash, because its second part is read without a
        ' check; "fr-FR" gives lang "fr" and slang "FR".
        langParts = sLangue.Split("-"c)
        lang = langParts(0)
        slang = langParts(1)
        InitializeComponent()
        ' Outside mobile mode the name panel is hidden; in mobile mode the library button is
        ' hidden instead.
        If CoreCtx.IsMobile = False Then
            PanelName.Visible = False
        Else
            Me.btnSelFromLib.Visible = False
        End If
        ' Runs after InitializeComponent because the control collection it walks is only filled
        ' there.
        LMWebCreatorKernelRes11.VBHelpers.LMInitControls(Me.Controls, m_kernel)
    End Sub


    '+===========================================================================
    '| ChangeFilenameInForm
    '|
    '+===========================================================================
    Private Sub ChangeFilenameInForm()
        txtFilename.Text = m_video.m_filename
        ' The preview loads the file only for a non-empty name containing a backslash, that is a
        ' local path; a URL such as one entered through butUrl is shown in the text box but not
        ' loaded here.
        If (m_video.m_filename.Length > 0) And (Not m_video.m_filename.IndexOf("\") = -1) Then
            m_video.m_technologieObject.PlayerLoadFile(m_video.m_filename)
        End If
    End Sub


    '+===========================================================================
    '| btnSelFromLib_Click
    '|
    '+===========================================================================
    Private Sub btnSelFromLib_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelFromLib.Click
        ' Cancelling the dialog or selecting nothing exits before the undo push, so the object is
        ' left untouched.
        If RadioFlashVideo.Checked Then
            Using frmSelFlashVideo As New FormSelectFlashVideo(m_kernel)
                If frmSelFlashVideo.ShowDialog(System.Windows.Forms.Application.OpenForms.Item(0)) <> DialogResult.OK Then Exit Sub
                If frmSelFlashVideo.FlashVideoSelect Is Nothing Then Exit Sub
                m_kernel.PushUndoModifyObject(m_objwrp, False)
                m_video.m_filename = frmSelFlashVideo.FlashVideoSelect.Filename
            End Using
            ChangeFilenameInForm()
        Else
            ' Library animations pick their player from the file extension after the name is
            ' stored.
            Dim s_anim As String
            Using frmSelAnim As New FormSelectAnim(m_kernel)
                If frmSelAnim.ShowDialog(System.Windows.Forms.Application.OpenForms.Item(0)) <> DialogResult.OK Then Exit Sub
                If frmSelAnim.AnimSelect Is Nothing Then Exit Sub
                s_anim = frmSelAnim.AnimSelect.Filename
            End Using
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_video.m_filename = s_anim
            ' InStrRev gives the 1-based position of the last dot, and Mid$ takes everything after
            ' it: for "clip.mov" idx is 5 and Mid$("clip.mov", 6, 3) gives "mov". With no dot idx
            ' is 0 and the whole name is taken.
            Dim idx As Integer = InStrRev(s_anim, ".")
            Dim TypeFile As String = Mid$(s_anim, idx + 1, Len(s_anim) - idx)
            If Not TypeFile Is Nothing Then
                TypeFile = UCase$(TypeFile)
                ' Setting the radio raises its CheckedChanged handler only if it was not already
                ' checked; the explicit creation below makes sure the preview is rebuilt in either
                ' case.
                If (TypeFile = "MP4") Or (TypeFile = "MOV") Then
                    RadioQuickTime.Checked = True
                    m_video.CreateTechnologieObject(OBJFlv.TechnoQuicktime)
                    m_video.m_technologieObject.PlayerCreate(Me.panPreview)
                ElseIf (TypeFile = "MPG") Or (TypeFile = "MPEG") Then
                Else
                    RadioWMP.Checked = True
                    m_video.CreateTechnologieObject(OBJFlv.TechnoWindowsMediaPlayer)
                    m_video.m_technologieObject.PlayerCreate(Me.panPreview)
                End If
            End If
            ChangeFilenameInForm()
            m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        End If
    End Sub

    ''' <summary>
    ''' The file picker used depends on the checked player radio. Each picker returning an empty
    ''' string leaves the object unchanged and skips the refresh at the end.
    ''' </summary>
    Public Sub butFNSelUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butFNSelUp.Click
        If RadioFlashVideo.Checked Then
            Dim s_flv As String = OpenFile.GetFlashVideoFile(Me, txtFilename.Text, True)
            If s_flv = "" Then Exit Sub
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_video.m_filename = s_flv
        End If
        If RadioHTML5Video.Checked Then
            Dim s_mp4 As String = OpenFile.GetHTML5VideoFile(Me, txtFilename.Text, True)
            If s_mp4 = "" Then Exit Sub
            If CoreCtx.IsMobile Then
                ' Substring takes the last four characters, lowered, so "a.MP4" passes and ".m4v"
                ' is refused with the resource message; a returned name shorter than four
                ' characters would throw here.
                Dim sExt As String = s_mp4.Substring(s_mp4.Length - 4).ToLower()
                If sExt <> ".mp4" Then
                    MessageBox.Show(m_video.m_ResMan.GetString("RES_MSG_ERROR_MP4"), m_video.m_ResMan.GetString("RES_TITLE_ERROR_MP4"), MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Exit Sub
                End If
            End If
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_video.m_filename = s_mp4
        End If
        ' The same extension rule as the library branch: MP4 and MOV switch to QuickTime, MPG and
        ' MPEG keep the current player, anything else switches to Windows Media Player.
        If RadioWMP.Checked Or RadioQuickTime.Checked Then
            Dim qvt_Filename As String = OpenFile.GetAnimFile(Me, txtFilename.Text, True)
            If qvt_Filename = "" Then Exit Sub
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_video.m_filename = qvt_Filename
            Dim idx As Integer = InStrRev(qvt_Filename, ".")
            Dim TypeFile As String = Mid$(qvt_Filename, idx + 1, Len(qvt_Filename) - idx)
            If Not TypeFile Is Nothing Then
                TypeFile = UCase$(TypeFile)
                If (TypeFile = "MP4") Or (TypeFile = "MOV") Then
                    RadioQuickTime.Checked = True
                    m_video.CreateTechnologieObject(OBJFlv.TechnoQuicktime)
                    m_video.m_technologieObject.PlayerCreate(Me.panPreview)
                ElseIf (TypeFile = "MPG") Or (TypeFile = "MPEG") Then
                Else
                    RadioWMP.Checked = True
                    m_video.CreateTechnologieObject(OBJFlv.TechnoWindowsMediaPlayer)
                    m_video.m_technologieObject.PlayerCreate(Me.panPreview)
                End If
            End If
        End If
        ChangeFilenameInForm()
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub

    ''' <summary>
    ''' Runs its body only once per bound object. It re-fetches the kernel, shares it with the
    ''' OpenFile helper, fills the tab, and sets the flag last so the handlers fired by FillVideoTab
    ''' stay inert.
    ''' </summary>
    Public Sub Init()
        If m_blnInitDone Then Return
        m_objwrp.GetKernel(m_kernel)
        OpenFile.m_kernel = m_kernel
        UcManageNameAndAlt1.Init(m_kernel, m_objwrp, m_video.GetPresetName())
        FillVideoTab()
        m_blnInitDone = True
    End Sub
    ''' <summary>
    ''' Clears the flag first so Init runs fully again for the new object.
    ''' </summary>
    Public Sub Reset(ByVal objmanage As OBJFlv, ByVal obj As LMHypKernelWrp11.CLMObject)
        m_blnInitDone = False
        m_video = objmanage
        m_objwrp = obj
        Init()
    End Sub
    ''' <summary>
    ''' False while controls are filled from the object; every change handler exits early until it
    ''' becomes True.
    ''' </summary>
    Private m_blnInitDone As Boolean = False
    ''' <summary>
    ''' Picker helper whose kernel is assigned in Init.
    ''' </summary>
    Dim OpenFile As New LMWebCreatorKernelRes11.ClassOpenFile()
    ''' <summary>
    ''' The null check lets Finish be called again after the player has already been cleared.
    ''' </summary>
    Public Sub Finish()
        If m_video.m_technologieObject IsNot Nothing Then
            m_video.m_technologieObject.PlayerDestroy()
        End If
        m_video.m_technologieObject = Nothing
    End Sub
    '+===========================================================================
    '| FillVideoTab
    '|
    '+===========================================================================
    Private Sub FillVideoTab()
        ' A flag matching none of the four cases leaves the radios as the designer set them.
        Select Case m_video.m_technologieflag
            Case OBJFlv.TechnoFlashVideo
                RadioFlashVideo.Checked = True
            Case OBJFlv.TechnoWindowsMediaPlayer
                RadioWMP.Checked = True
            Case OBJFlv.TechnoQuicktime
                RadioQuickTime.Checked = True
            Case OBJFlv.TechnoHTML5Video
                RadioHTML5Video.Checked = True
        End Select
        '++++++++++++++++++++++++++   SelectPlayer() +++++++++++++++++++++
        SelectPlayer()

        '++++++++++++++++++++++++++   ChangeFilenameInForm() +++++++++++++++++++++
        ChangeFilenameInForm()
        chkLoop.Checked = m_video.m_loop
        chkAutoStart.Checked = m_video.m_autostart
        chkControlBar.Checked = m_video.m_controlbar
        chkContextMenu.Checked = m_video.m_contextmenu


        ' The stored quality is used directly as the combo index; a value outside the item range
        ' makes SelectedIndex throw ArgumentOutOfRangeException.
        ComboQuality.SelectedIndex = m_video.m_quality
        panPreview2.Visible = False
        ' In mobile mode the player choice, the context menu and the quality controls are hidden,
        ' and the three remaining checkboxes are stacked 16 pixels apart from the top-left corner.
        If CoreCtx.IsMobile Then
            RadioFlashVideo.Visible = False
            RadioHTML5Video.Visible = False
            RadioQuickTime.Visible = False
            RadioWMP.Visible = False
            chkContextMenu.Visible = False
            LabelQuality.Visible = False
            ComboQuality.Visible = False
            panPreview2.Visible = False
            chkAutoStart.Location = New System.Drawing.Point(0, 0)
            chkControlBar.Location = New System.Drawing.Point(0, 16)
            chkLoop.Location = New System.Drawing.Point(0, 32)

        End If
    End Sub
    '+===========================================================================
    '| SelectPlayer
    '|
    '+===========================================================================
    Private Sub SelectPlayer()
        ' Stays 0 if no radio is checked. Quality is only enabled for Flash video.
        Dim idxPlayer As Integer
        If RadioFlashVideo.Checked Then
            idxPlayer = OBJFlv.TechnoFlashVideo
            LabelQuality.Enabled = True
            ComboQuality.Enabled = True
        ElseIf RadioWMP.Checked Then
            idxPlayer = OBJFlv.TechnoWindowsMediaPlayer
            LabelQuality.Enabled = False
            ComboQuality.Enabled = False
        ElseIf RadioQuickTime.Checked Then
            idxPlayer = OBJFlv.TechnoQuicktime
            LabelQuality.Enabled = False
            ComboQuality.Enabled = False
        ElseIf RadioHTML5Video.Checked Then
            idxPlayer = OBJFlv.TechnoHTML5Video
            LabelQuality.Enabled = False
            ComboQuality.Enabled = False
        End If
        m_video.CreateTechnologieObject(idxPlayer)
        m_video.m_technologieObject.PlayerCreate(Me.panPreview)
        ' Unlike ChangeFilenameInForm, any non-empty name is loaded here, URLs included.
        If m_video.m_filename <> "" Then
            m_video.m_technologieObject.PlayerLoadFile(m_video.m_filename)
        End If
    End Sub

    Private Sub butUrl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butUrl.Click
        Dim s_url As String
        Using frmUrl As New LMWebCreatorKernelRes11.FormURL(m_kernel)
            ' Pre-fills the dialog only when the current text has no backslash, so a local path is
            ' not offered as a URL.
            If txtFilename.Text.IndexOf("\") = -1 Then frmUrl.txtURL.Text = txtFilename.Text
            frmUrl.ShowDialog(Application.OpenForms.Item(0))
            ' The result is read from the form's DialogResult property after ShowDialog returns.
            If Not frmUrl.DialogResult = Windows.Forms.DialogResult.OK Then Exit Sub
            s_url = frmUrl.txtURL.Text
        End Using
        ' An empty URL or one equal to the current text records no undo step.
        If s_url = "" Then Exit Sub
        If s_url = txtFilename.Text Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_video.m_filename = s_url
        ChangeFilenameInForm()
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub
    ''' <summary>
    ''' CheckedChanged also fires on the radio being unchecked; the Checked test lets only the newly
    ''' checked radio rebuild the player. The undo push comes before the flag assignment so the
    ''' snapshot holds the previous technology.
    ''' </summary>
    Private Sub RadioFlashVideo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioFlashVideo.CheckedChanged
        If m_blnInitDone = False Then Exit Sub
        If RadioFlashVideo.Checked Then
            SelectPlayer()
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_video.m_technologieflag = OBJFlv.TechnoFlashVideo
            m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for Windows Media Player.
    ''' </summary>
    Private Sub RadioWMP_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioWMP.CheckedChanged
        If m_blnInitDone = False Then Exit Sub
        If RadioWMP.Checked Then
            SelectPlayer()
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_video.m_technologieflag = OBJFlv.TechnoWindowsMediaPlayer
            m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for QuickTime.
    ''' </summary>
    Private Sub RadioQuickTime_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioQuickTime.CheckedChanged
        If m_blnInitDone = False Then Exit Sub
        If RadioQuickTime.Checked Then
            SelectPlayer()
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_video.m_technologieflag = OBJFlv.TechnoQuicktime
            m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        End If
    End Sub
    ''' <summary>
    ''' Same pattern for HTML5 video.
    ''' </summary>
    Private Sub RadioHTML5Video_CheckedChanged(sender As Object, e As EventArgs) Handles RadioHTML5Video.CheckedChanged
        If m_blnInitDone = False Then Exit Sub
        If RadioHTML5Video.Checked Then
            SelectPlayer()
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_video.m_technologieflag = OBJFlv.TechnoHTML5Video
            m_kernel.ReflectPropertyChange(m_objwrp.objectname)
        End If
    End Sub


    ''' <summary>
    ''' Like the other option handlers, it snapshots for undo before writing the field and then
    ''' reports the change by object name.
    ''' </summary>
    Private Sub chkAutoStart_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAutoStart.CheckedChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_video.m_autostart = chkAutoStart.Checked
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub

    Private Sub chkControlBar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkControlBar.CheckedChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_video.m_controlbar = chkControlBar.Checked
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub

    Private Sub chkLoop_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkLoop.CheckedChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_video.m_loop = chkLoop.Checked
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub

    Private Sub chkContextMenu_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkContextMenu.CheckedChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_video.m_contextmenu = chkContextMenu.Checked
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub

    ''' <summary>
    ''' Stored as the raw index, the same value FillVideoTab writes back into SelectedIndex.
    ''' </summary>
    Private Sub ComboQuality_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboQuality.SelectedIndexChanged
        If m_blnInitDone = False Then Exit Sub
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_video.m_quality = ComboQuality.SelectedIndex
        m_kernel.ReflectPropertyChange(m_objwrp.objectname)
    End Sub
End Class
