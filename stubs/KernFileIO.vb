' Stand-in for the host editor's page file reader and writer, a line at a time.
Imports System.IO

Namespace KernFileIO

    Public Class KernFileIO

        Private m_reader As StreamReader
        Private m_writer As StreamWriter

        Sub New(ByVal path As String, ByVal forWriting As Boolean)
            If forWriting Then
                m_writer = New StreamWriter(path, False, New Text.UTF8Encoding(False))
            Else
                m_reader = New StreamReader(path, Text.Encoding.UTF8)
            End If
        End Sub

        ' The next line, or Nothing past the end.
        Public Sub LoadStringW(ByRef s As String)
            s = m_reader.ReadLine()
        End Sub

        Public Sub WriteString(ByVal s As String)
            m_writer.WriteLine(s)
        End Sub

        Public Sub Close()
            If m_reader IsNot Nothing Then m_reader.Close()
            If m_writer IsNot Nothing Then m_writer.Close()
        End Sub

    End Class

End Namespace
