' Replacement for the maker's CSeCommons library (absent): wireless M-Bus frame (EN 13757-4 link layer, CI field).
Namespace CSeCommons

    ''' <summary>
    ''' A received wireless M-Bus frame: L C M(2) A(6: ID4 Ver Type) CI ... (frame format A; the block CRCs, when present,
    ''' are removed). The bytes after the CI field are read by the derived classes.
    ''' </summary>
    Public Class CMBusPacket

        ''' <summary>CI field of the frame.</summary>
        Public Enum CI_FIELD_TYPE As Integer
            ''' <summary>Response with the long (12-byte) transport header: ID4 M2 Ver Type ACC Status Config2.</summary>
            HCA_WMBUS_RESPONSE_LONG_TRANSPORT_ENCRYPTED_12 = &H72
        End Enum

        ''' <summary>Result of reading the measures of a frame; NONE = read.</summary>
        Public Enum READ_MEASURE_RESULT As Integer
            NONE = 0
            WRONG_FRAME = 1
            DECRYPTION_FAILED = 2
            NO_MEASURES = 3
        End Enum

        Private Const LINK_HEADER_SIZE As Integer = 10   ' L C M2 A6
        Private Const CI_OFFSET As Integer = 10

        ''' <summary>The frame from the L field on, without block CRCs; Nothing when the bytes are no frame.</summary>
        Protected m_Frame As Byte()

        ''' <summary>CI field of the frame (0 when the bytes are no frame).</summary>
        Public Property CI_Field As CI_FIELD_TYPE

        Public Sub New(ByVal frame As Byte())
            If frame Is Nothing OrElse frame.Length < LINK_HEADER_SIZE + 1 Then
                Return
            End If
            Dim n As Integer = frame(0) + 1
            If frame.Length = n Then
                m_Frame = frame
            Else
                ' Format A: a CRC (2 bytes) after the first 10 bytes and after every next block of 16 bytes
                Dim blocks As Integer = 1 + CInt(Math.Ceiling((n - LINK_HEADER_SIZE) / 16.0))
                If frame.Length <> n + 2 * blocks Then
                    Return
                End If
                m_Frame = New Byte(n - 1) {}
                Dim src As Integer = 0
                Dim dst As Integer = 0
                Dim blockLen As Integer = LINK_HEADER_SIZE
                While dst < n
                    Dim count As Integer = Math.Min(blockLen, n - dst)
                    Array.Copy(frame, src, m_Frame, dst, count)
                    dst += count
                    src += count + 2
                    blockLen = 16
                End While
            End If
            CI_Field = CType(m_Frame(CI_OFFSET), CI_FIELD_TYPE)
        End Sub

        ''' <summary>Index in m_Frame of the first byte after the CI field.</summary>
        Protected ReadOnly Property ApplicationOffset As Integer
            Get
                Return CI_OFFSET + 1
            End Get
        End Property

    End Class

End Namespace
