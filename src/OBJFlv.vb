' Manages a page video object: it holds the playback settings, reads and writes them as four text
' lines in the scene file, and imports the media into the project before saving. Drawing and
' HTML/DHTML export are handed to a playback-technology object (Flash, Windows Media Player,
' QuickTime or HTML5). That object is chosen by m_technologieflag and created lazily on first use
' or rebuilt on copy. Init must run first, because every other member reaches the kernel and the
' object wrapper through the values it sets. ConvertToVideoFlash can replace the source with an
' .flv produced by an external converter.
Option Strict Off
Option Explicit On
Imports LMHypKernelWrp11
Imports KernelManageObject
Imports KernFileIO
Imports System.Drawing
Imports LMWebCreatorCommon


Public Class OBJFlv
    Inherits CLMManageObject
    Dim m_kernel As LMHypKernelWrp11.CLMKernel
    Public m_netcomclass As VideoPropertyClass
    Public m_filename As String = ""
    Public m_autostart As Boolean = True
    Public m_contextmenu As Boolean = True
    ''' <summary>
    ''' Written to and read from the scene file as a plain integer; its meaning is left to the
    ''' technology objects.
    ''' </summary>
    Public m_quality As Integer = 2
    Public m_overwritebggcolor As Boolean = False
    Public m_bgcolor As Color = Color.Black
    Public m_loop As Boolean = False
    Public m_controlbar As Boolean = True
    Public Const TechnoFlashVideo As Integer = 0
    Public Const TechnoWindowsMediaPlayer As Integer = 1
    Public Const TechnoQuicktime As Integer = 2
    Public Const TechnoHTML5Video As Integer = 3
    ''' <summary>
    ''' Holds one of the four Techno constants and selects which technology object
    ''' CreateTechnologieObject builds.
    ''' </summary>
    Public m_technologieflag As Integer = TechnoFlashVideo
    ''' <summary>
    ''' Built on demand from m_technologieflag; Draw and the export methods create it if it is still
    ''' Nothing.
    ''' </summary>
    Public m_technologieObject As CTechnologie = Nothing
    Public m_lasttechnologieObject As CTechnologie = Nothing
    Public m_bmpThumbnail As System.Drawing.Bitmap
    Public m_ResMan As System.Resources.ResourceManager = New System.Resources.ResourceManager("BrisaRo.strings", Me.GetType().Assembly)

    ''' <summary>
    ''' The wrapper stored here backs m_objectwrp, and the kernel fetched from it is used by
    ''' loading, saving, importing and conversion.
    ''' </summary>
    Public Overrides Sub Init(ByVal objet As Object)

        m_privateobjectwrp = objet

        m_objectwrp.GetKernel(m_kernel)
        m_netcomclass = New VideoPropertyClass(m_objectwrp, Me)
        ' Magenta pixels in the thumbnail become transparent, so the icon blends with whatever is
        ' behind it.
        m_bmpThumbnail = m_ResMan.GetObject("ImageThumbnail")
        m_bmpThumbnail.MakeTransparent(Color.Magenta)
        SupportsApparition = True
        SupportsFrame = True
        ' On mobile the defaults change to HTML5 video laid out full width with small vertical
        ' margins and no autostart; a later Load can still overwrite the technology and autostart.
        If CoreCtx.IsMobile = True Then
            m_technologieflag = TechnoHTML5Video
            m_objectwrp.floating = 1
            m_objectwrp.margin_top = 3
            m_objectwrp.margin_bottom = 3
            m_objectwrp.margin_left = 0
            m_objectwrp.margin_right = 0
            m_objectwrp.IsFullWidth = True
            m_autostart = False
        End If
    End Sub

    Public Overrides ReadOnly Property ObjectName() As String
        Get
            If m_objectwrp Is Nothing Then
                Return ""
            End If
            Return m_objectwrp.objectname
        End Get
    End Property

    Public ReadOnly Property m_objectwrp() As LMHypKernelWrp11.CLMObject
        Get
            Return m_privateobjectwrp
        End Get
    End Property

    Public Property BgColorStr() As String
        Get
            ' Gives the colour as "R,G,B" without alpha; for example, Color.Black yields "0,0,0".
            Return m_bgcolor.R & "," & m_bgcolor.G & "," & m_bgcolor.B
        End Get
        Set(ByVal value As String)
            ' Expects at least three comma-separated integers; "255,0,0" becomes opaque red,
            ' because alpha is always forced to 255.
            Dim sparam As String() = Split(value, ",")
            m_bgcolor = System.Drawing.Color.FromArgb(255, CInt(sparam(0)), CInt(sparam(1)), CInt(sparam(2)))
        End Set
    End Property

    ''' <summary>
    ''' Reads four lines in the order Save writes them: the file name or "NULL", then "autostart
    ''' controlbar contextmenu quality", then "technology loop overwritebg 0", then "R G B 0". Any
    ''' failure returns False, and fields read before the failure keep their new values.
    ''' </summary>
    Public Overrides Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean
        Dim line As String
        Try
            fio.LoadStringW(m_filename)
            If m_filename = "NULL" Then
                m_filename = ""
            Else
                ' Stored paths are relative to the project; they are turned absolute here and
                ' reported through CheckFile if the file cannot be found.
                m_filename = m_kernel.FileToAbsolutePath(m_filename)
                m_kernel.CheckFile(m_filename, -1, 0, m_kernel.GetCurrentPageFilename(), ObjectName, "Video:Load - filename not found")
            End If
            fio.LoadStringW(line)
            Dim st As String() = line.Split(" "c)
            m_autostart = CBool(st(0))
            m_controlbar = CBool(st(1))
            m_contextmenu = CBool(st(2))
            m_quality = CInt(st(3))
            ' The context-menu value just read from the file is replaced, so after loading this
            ' flag is always True.
            m_contextmenu = True
            fio.LoadStringW(line)
            st = line.Split(" "c)
            m_technologieflag = CInt(st(0))
            m_loop = CBool(st(1))
            m_overwritebggcolor = CBool(st(2))
            fio.LoadStringW(line)
            st = line.Split(" "c)
            m_bgcolor = System.Drawing.Color.FromArgb(255, CInt(st(0)), CInt(st(1)), CInt(st(2)))
        Catch
            Return False
        End Try
        Return True
    End Function
    Public Overrides Function SetPageMarkerTag() As String
        Return "VIDEO {"
    End Function

    Public Overrides Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean

        ' An empty file name is saved as the token "NULL", which Load maps back to "".
        Dim filenameinscn As String = m_filename
        If filenameinscn = "" Then
            filenameinscn = "NULL"
        Else
            filenameinscn = m_kernel.FileToRelatifPath(m_filename)
        End If
        fio.WriteString(filenameinscn)
        ' In VB CInt(True) is -1, so negating it writes 1 for True and 0 for False; Load's CBool
        ' turns "1" and "0" back into True and False.
        fio.WriteString(-CInt(m_autostart) & " " & -CInt(m_controlbar) & " " & -CInt(m_contextmenu) & " " & m_quality)
        ' The trailing "0" fills a fourth column that Load does not read.
        fio.WriteString(m_technologieflag & " " & -CInt(m_loop) & " " & -CInt(m_overwritebggcolor) & " " & "0")
        fio.WriteString(m_bgcolor.R & " " & m_bgcolor.G & " " & m_bgcolor.B & " " & "0")

        Return True

    End Function

    ''' <summary>
    ''' Empty names are skipped, and so are names containing "/", which covers web URLs.
    ''' </summary>
    Public Overrides Sub PreSave()
        If m_filename = "" Then
            Return
        End If
        If m_filename.IndexOf("/") >= 0 Then
            Return
        End If
        Dim fi As New System.IO.FileInfo(m_filename)
        ' For .ogg, .mp4 or .webm, the file and its siblings with the same base name are all
        ' imported. For example, "C:\v\clip.MP4" gives base "C:\v\clip" and imports clip.ogg,
        ' clip.mp4 and clip.webm.
        If fi.Extension.ToUpper = ".OGG" Or fi.Extension.ToUpper = ".MP4" Or fi.Extension.ToUpper = ".WEBM" Then
            Dim f1 As String = m_filename
            Dim f0 As String
            m_kernel.ImportFileToProject(m_filename, "VIDEOS")
            f0 = f1.Substring(0, f1.LastIndexOf("."))
            m_kernel.ImportFileToProject(f0 & ".ogg", "VIDEOS")
            m_kernel.ImportFileToProject(f0 & ".mp4", "VIDEOS")
            m_kernel.ImportFileToProject(f0 & ".webm", "VIDEOS")
            Exit Sub
        End If
        m_kernel.ImportFileToProject(m_filename, "VIDEOS")

    End Sub

    ''' <summary>
    ''' Drawing is left to the current technology object, which is created first if needed.
    ''' </summary>
    Public Overrides Sub Draw(ByVal graf As System.Drawing.Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer)
        If m_technologieObject Is Nothing Then
            CreateTechnologieObject(m_technologieflag)
        End If
        m_technologieObject.Draw(graf, xi, yi, wi, hi)
    End Sub
    Public Overrides Sub DrawThumbnail(ByVal graf As Graphics, ByVal wi As Integer, ByVal hi As Integer)

        graf.DrawImage(m_bmpThumbnail, 0, 0, wi, hi)
    End Sub
    Overrides Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Integer) As Boolean

        If m_technologieObject Is Nothing Then
            CreateTechnologieObject(m_technologieflag)
        End If
        If m_filename = "" Then
            Return True
        End If

        ' The technology object's result is not passed back; this method only returns True early
        ' when there is no file.
        m_technologieObject.ExportHTMLLayoutObjectPre(fio, strFrameStart, strFrameEnd, alt, userid)


    End Function
    Overrides Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean

        ' On mobile the style string is widened: for userid "v1" it becomes "#v1Inner," before the
        ' given text, followed by "#v1Inner{margin: 0px 0px !important;}", which cancels the inner
        ' element's margins.
        If CoreCtx.IsMobile = True Then
            strCSSObj = "#" & userid & "Inner," & strCSSObj
            strCSSObj = strCSSObj & "#" & userid & "Inner{margin: 0px 0px !important;}"
        End If
        MyBase.ExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)
    End Function
    Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        If m_technologieObject Is Nothing Then
            CreateTechnologieObject(m_technologieflag)
        End If

        If m_filename = "" Then
            Return True
        End If

        m_technologieObject.ExportToDHTML(fio, userid, strBaseParam)


    End Function

    Overrides Function GetPresetName() As String
        Return "Video"
    End Function
    Overrides Function GetPropertyClass() As Object
        Return m_netcomclass
    End Function

    ''' <summary>
    ''' Returns a short label only for an existing local file: empty names, names starting with
    ''' "http" in any case, and missing files all give "". Otherwise it returns the bare file name,
    ''' or the project-relative path if building FileInfo throws.
    ''' </summary>
    Overrides Function GetInfo() As String
        If m_filename = "" Then
            Return ("")
        End If
        If m_filename.ToUpper.StartsWith("HTTP") Then
            Return ("")
        End If

        If System.IO.File.Exists(m_filename) = False Then
            Return ("")
        End If

        Try
            Dim fi As New System.IO.FileInfo(m_filename)
            Return (fi.Name)
        Catch ex As Exception
            Return (m_kernel.FileToRelatifPath(m_filename))
        End Try

    End Function
    Public Overrides Sub ShowTabElement(ByVal tab As System.Windows.Forms.TabPage)

        ' Tab pages are cached by the wrapper's dllname; the first call builds and initialises
        ' one, and later calls reuse it after Reset points it at this object.
        Dim tabvideo As TabVideo
        If m_tabelems.ContainsKey(m_objectwrp.dllname) = False Then
            tabvideo = New TabVideo(Me, m_objectwrp)
            tabvideo.BackColor = Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
            tabvideo.ForeColor = Drawing.Color.FromKnownColor(System.Drawing.KnownColor.WindowText)
            tabvideo.Init()
            m_tabelems.Add(m_objectwrp.dllname, tabvideo)
        Else
            tabvideo = m_tabelems(m_objectwrp.dllname)
            tabvideo.Reset(Me, m_objectwrp)
        End If
        tab.Controls.Add(tabvideo)
    End Sub

    Public Overrides Sub SetTabOptions(ByVal tab As Object)

        tab.Init(m_objectwrp, "Video")
        tab.Visible = True

    End Sub

    ''' <summary>
    ''' The cast throws if obj is not an OBJFlv. After copying, the technology object is rebuilt so
    ''' it matches the copied flag rather than keeping the old one.
    ''' </summary>
    Public Overrides Sub CopyFrom(ByVal obj As CLMManageObject)
        Dim obj2 As OBJFlv = CType(obj, OBJFlv)
        m_filename = obj2.m_filename

        m_loop = obj2.m_loop
        m_autostart = obj2.m_autostart
        m_contextmenu = obj2.m_contextmenu
        m_quality = obj2.m_quality
        m_overwritebggcolor = obj2.m_overwritebggcolor
        m_bgcolor = obj2.m_bgcolor
        m_controlbar = obj2.m_controlbar
        m_technologieflag = obj2.m_technologieflag
        m_technologieObject = Nothing
        CreateTechnologieObject(m_technologieflag)

    End Sub

    Public Sub CreateTechnologieObject(ByVal techno As Integer)

        ' A value outside the four constants matches no case and leaves m_technologieObject
        ' unchanged.
        Select Case techno
            Case TechnoFlashVideo
                m_technologieObject = New CTechnologieVideoFlash(m_kernel, Me, m_ResMan)
            Case TechnoWindowsMediaPlayer
                m_technologieObject = New CTechnologieWMP(m_kernel, Me, m_ResMan)
            Case TechnoQuicktime
                m_technologieObject = New CTechnologieQT(m_kernel, Me, m_ResMan)
            Case TechnoHTML5Video
                m_technologieObject = New CTechnologieHTML5Video(m_kernel, Me, m_ResMan)
        End Select

    End Sub
    Public Overrides Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)

        w = 300
        h = 250


    End Sub

    Public Overrides Function WantLink() As Integer
        Return 0
    End Function

    Overrides Function WantDefaultMouseEvents() As Boolean
        Return False
    End Function

    Overrides Function WantDefaultControlBarActions() As Boolean
        Return True
    End Function

    ''' <summary>
    ''' Asks before converting unless the user chose not to see the notice; Cancel stops before any
    ''' file work. The output goes to the project's Videos folder with the source's base name, for
    ''' example "D:\m\clip.avi" becomes ScnPath &amp; "Videos\clip.flv".
    ''' </summary>
    Public Sub ConvertToVideoFlash(ByVal filename As String)
        If filename = "" Then
            Exit Sub
        End If
        Dim f As New FormDYKMustConvert(m_kernel)

        If f.DontShow = False Then
            If f.ShowDialog() = DialogResult.Cancel Then
                Exit Sub
            End If
        End If

        Dim fi As New System.IO.FileInfo(filename)

        Dim fname As String = m_kernel.ScnPath & "Videos\" & Mid(fi.Name, 1, fi.Name.Length - fi.Extension.Length) & ".flv"
        System.IO.Directory.CreateDirectory(m_kernel.ScnPath & "Videos\")
        Dim fi2 As New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
        ' The converter is looked up next to the running executable; if it is not there, no
        ' conversion runs.
        Dim fexe As String = (fi2.DirectoryName & "\FlashVideoCreator.exe")
        Dim prs As System.Diagnostics.Process = Nothing
        If System.IO.File.Exists(fexe) Then
            prs = System.Diagnostics.Process.Start(fexe, """" & filename & """ " & """" & fname & """")
            ' Polling in 100 ms steps with DoEvents keeps the UI responsive while the converter
            ' runs.
            Do Until prs.HasExited

                System.Windows.Forms.Application.DoEvents()
                prs.WaitForExit(100)
            Loop
            prs.Dispose()

        End If
        ' m_filename is replaced only when the expected .flv exists afterwards, so a failed or
        ' skipped conversion keeps the original source.
        If System.IO.File.Exists(fname) = False Then
            Exit Sub
        End If
        m_filename = fname
    End Sub
    Overrides Sub SetTabPosition(ByVal tab As Object)
        tab.InitTP(m_objectwrp, True, True, True, False, False, True, True, True, True)
        tab.Visible = True

    End Sub
    ''' <summary>
    ''' Matching uses the lower-cased extension against a fixed list, so "CLIP.MOV" is accepted and
    ''' a file with no extension is refused.
    ''' </summary>
    Overrides Function SupportFileDropped(ByVal filename As String) As Boolean
        Dim fi As New System.IO.FileInfo(filename)
        Dim ext As String = fi.Extension.ToLower()
        Dim exts As String = ".flv,.mpg,.mpeg,.mp4,.mov,.qt,.avi,.ogg,.mp4,.webm"
        Dim tmp As String() = exts.Split(","c)
        For Each s As String In tmp
            If s = ext Then
                Return (True)
            End If
        Next
        Return (False)
    End Function

    Public Overrides Sub SetTabActions(ByVal tab As Object)
        tab.Visible = False
    End Sub


End Class
