' Stand-in for the editor's page file (KernFileIO): one string a line, UTF-8.
Namespace KernFileIO

    Public Class KernFileIO
        Private m_writer As IO.StreamWriter
        Private m_reader As IO.StreamReader

        Public Sub New(ByVal filename As String, ByVal forWriting As Boolean)
            If forWriting Then
                m_writer = New IO.StreamWriter(filename, False, New Text.UTF8Encoding(False))
            Else
                m_reader = New IO.StreamReader(filename, Text.Encoding.UTF8)
            End If
        End Sub

        Public Sub WriteString(ByVal s As String)
            m_writer.WriteLine(s)
        End Sub

        ''' <summary>The next line, Nothing past the end.</summary>
        Public Sub LoadStringW(ByRef s As String)
            s = m_reader.ReadLine()
        End Sub

        Public Sub Close()
            If m_writer IsNot Nothing Then m_writer.Close()
            If m_reader IsNot Nothing Then m_reader.Close()
        End Sub
    End Class

End Namespace
