' Stand-in for the editor's FlashVideoCreator.exe: FlashVideoCreator.exe "src" "dest.flv" hands the
' conversion to ffmpeg; backslash paths become this machine's, the exit code is ffmpeg's.
Module FlashVideoCreator
    Function Main(ByVal args() As String) As Integer
        If args.Length <> 2 Then
            Console.Error.WriteLine("usage: FlashVideoCreator.exe ""source"" ""dest.flv""")
            Return 2
        End If
        Dim info As New Diagnostics.ProcessStartInfo("ffmpeg")
        info.Arguments = "-y -loglevel error -i """ & args(0).Replace("\", "/") & """ """ & args(1).Replace("\", "/") & """"
        info.UseShellExecute = False
        Using ffmpeg As Diagnostics.Process = Diagnostics.Process.Start(info)
            ffmpeg.WaitForExit()
            Return ffmpeg.ExitCode
        End Using
    End Function
End Module
