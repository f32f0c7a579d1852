' Stand-in for the host's library KernFileIO: a file that the host writes (exported pages, page
' files) and reads back. The host can't be had; this holds only what the plug-in and the example call.
Imports System.Text

Namespace KernFileIO

    Public Class KernFileIO
        Private ReadOnly m_stream As FileStream

        ''' <summary>
        ''' Opens the file to write (made anew) or to read. The stream keeps no buffer, so branches
        ''' written or read through hfile share its position.
        ''' </summary>
        Public Sub New(filePath As String, Optional forWriting As Boolean = True)
            If forWriting Then
                m_stream = New FileStream(filePath, FileMode.Create, FileAccess.ReadWrite, FileShare.Read, 1)
            Else
                m_stream = New FileStream(filePath, FileMode.Open, FileAccess.Read, FileShare.Read, 1)
            End If
        End Sub

        Public ReadOnly Property hfile As IntPtr
            Get
                Return m_stream.Handle
            End Get
        End Property

        Public Sub WriteString(text As String)
            Dim bytes = Encoding.UTF8.GetBytes(text)
            m_stream.Write(bytes, 0, bytes.Length)
        End Sub

        ''' <summary>
        ''' Reads up to the next line end; Nothing at the end of the file.
        ''' </summary>
        Public Function ReadString() As String
            Dim bytes As New List(Of Byte)
            Dim value = m_stream.ReadByte()
            If value < 0 Then Return Nothing
            While value >= 0 AndAlso value <> 10
                If value <> 13 Then bytes.Add(CByte(value))
                value = m_stream.ReadByte()
            End While
            Return Encoding.UTF8.GetString(bytes.ToArray())
        End Function

        Public Sub Close()
            m_stream.Close()
        End Sub
    End Class

End Namespace
