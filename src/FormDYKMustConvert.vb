' Shows a notice before a video is converted and keeps a per-user "don't show again" choice in the
' registry, under the kernel's key base plus "Environnement". When the form loads, the stored flag
' fills the checkbox. Each toggle of the checkbox writes the flag straight back, so no separate
' save step is needed.
Option Strict Off
Option Explicit On
Imports LMHypKernelWrp11
Imports LMWebCreatorKernelRes11


Public Class FormDYKMustConvert
    Dim m_kernel As CLMKernel

    ''' <summary>
    ''' The kernel passed in supplies the registry key base and initialises the form's controls, so
    ''' it must be ready before the form is built.
    ''' </summary>
    Public Sub New(ByRef kern As CLMKernel)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_kernel = kern
        VBHelpers.LMInitControls(Controls, m_kernel)
    End Sub

    Public Property DontShow() As Boolean
        Get
            ' Errors are skipped: if the key or value is missing, value stays 0 and the getter
            ' returns False, so the notice is shown by default.
            On Error Resume Next
            Dim keyBase As String
            Dim langage As String
            Dim value As Integer = 0
            m_kernel.GetRegKeyBase(keyBase)
            keyBase = keyBase & "Environnement"
            Dim regKey As Microsoft.Win32.RegistryKey = _
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyBase, False)
            value = CInt(regKey.GetValue("NePasAfficherInfoMsgConvertFLV"))
            regKey.Close()
            m_kernel.GetAppliactionLanguage(langage)
            If value = 0 Then
                Return False
            Else
                Return True
            End If
        End Get
        Set(ByVal Value As Boolean)
            ' If the key cannot be opened for writing, the error is skipped and nothing is stored.
            On Error Resume Next
            Dim keyBase As String
            m_kernel.GetRegKeyBase(keyBase)
            keyBase = keyBase & "Environnement"
            Dim regKey As Microsoft.Win32.RegistryKey = _
                Microsoft.Win32.Registry.CurrentUser.OpenSubKey(keyBase, True)

            ' The flag is stored as an integer, 1 for True and 0 for False, which the getter reads
            ' back as nonzero or zero.
            If Value = True Then
                regKey.SetValue("NePasAfficherInfoMsgConvertFLV", 1)
            Else
                regKey.SetValue("NePasAfficherInfoMsgConvertFLV", 0)
            End If
            regKey.Close()
        End Set
    End Property

    Private Sub FormDYKMustConvert_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        chkDontShow.Checked = DontShow()
    End Sub

    Private Sub chkDontShow_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDontShow.CheckedChanged
        DontShow = chkDontShow.Checked
    End Sub
End Class
