Imports System.IO
Imports System.Runtime.InteropServices

''' <summary>
''' CRC of the recorder's files. One CRC-16 for all of them: CRC-16/CCITT-FALSE (polynomial
''' 0x1021, initial value 0xFFFF, not reflected, no final XOR; "123456789" gives 0x29B1), kept
''' big-endian (high byte first) in the files.
''' .secm/.secs: the last two bytes of the structure hold the CRC of all bytes before them, as
''' stored (FormRecord WriteSecurityMainManage/SubManage). dmtcrc(n) of their CRC table holds
''' getFileCRC of the n-th .dmt/.dst of the chain. user.dat: after XOR 0xFF of every byte, the last
''' two bytes hold the CRC of all bytes but the last four.
''' </summary>
Module CrcModule

    ''' <summary>CRC-16/CCITT-FALSE of count bytes of buf from start.</summary>
    Function CalcCrcValue(ByVal buf As Byte(), ByVal start As Integer, ByVal count As Integer) As UInt16
        Dim crc As Integer = &HFFFF
        For i As Integer = start To start + count - 1
            crc = crc Xor (CInt(buf(i)) << 8)
            For b As Integer = 0 To 7
                If (crc And &H8000) <> 0 Then
                    crc = ((crc << 1) Xor &H1021) And &HFFFF
                Else
                    crc = (crc << 1) And &HFFFF
                End If
            Next
        Next
        Return CUShort(crc)
    End Function

    ''' <summary>
    ''' Checks the CRC at the end of a .secs (stSubMngFDA) or any other manager file taken as .secm
    ''' (stMainMngFDA). 0: OK, -1: mismatch, file too short or unreadable (the last shows the error).
    ''' </summary>
    Function CheckCRC(ByVal path As String, ByVal form As Form) As Integer
        Try
            Dim size As Integer
            If String.Compare(System.IO.Path.GetExtension(path), ".secs", True) = 0 Then
                size = Marshal.SizeOf(GetType(FileFmtDef.stSubMngFDA))
            Else
                size = Marshal.SizeOf(GetType(FileFmtDef.stMainMngFDA))
            End If
            Dim buf() As Byte = File.ReadAllBytes(path)
            If buf.Length < size Then Return -1
            If CalcCrcValue(buf, 0, size - 2) <> ConvByteToUInt16(buf(size - 2), buf(size - 1)) Then Return -1
        Catch ex As Exception
            MsgBoxEx(form, ex.Message, MsgBoxStyle.Critical, "")
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' CRC of a whole file (a .dmt/.dst of a record chain). An unreadable file shows the error and
    ''' gives 0.
    ''' </summary>
    Function getFileCRC(ByVal path As String, ByVal form As Form) As UInt16
        Try
            Dim buf() As Byte = File.ReadAllBytes(path)
            Return CalcCrcValue(buf, 0, buf.Length)
        Catch ex As Exception
            MsgBoxEx(form, ex.Message, MsgBoxStyle.Critical, "")
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Checks user.dat (stUsrFile, every byte XOR 0xFF). 0: OK, -1: mismatch, file too short or
    ''' unreadable (the last shows the error).
    ''' </summary>
    Function CheckUserFileCRC(ByVal path As String, ByVal form As Form) As Integer
        Try
            Dim size As Integer = Marshal.SizeOf(GetType(FileFmtDef.stUsrFile))
            Dim buf() As Byte = File.ReadAllBytes(path)
            If buf.Length < size Then Return -1
            For i As Integer = 0 To size - 1
                buf(i) = buf(i) Xor &HFF
            Next
            If CalcCrcValue(buf, 0, size - 4) <> ConvByteToUInt16(buf(size - 2), buf(size - 1)) Then Return -1
        Catch ex As Exception
            MsgBoxEx(form, ex.Message, MsgBoxStyle.Critical, "")
            Return -1
        End Try
        Return 0
    End Function

    ''' <summary>Two bytes, high first, as a UInt16.</summary>
    Function ConvByteToUInt16(ByVal hi As Byte, ByVal lo As Byte) As UInt16
        Return CUShort((CInt(hi) << 8) Or lo)
    End Function

    ''' <summary>A UInt16 as two bytes, low byte first: (0) low, (1) high.</summary>
    Function COnvUInt16ToByte(ByVal v As UInt16) As Byte()
        Return New Byte() {CByte(v And &HFF), CByte(v >> 8)}
    End Function

End Module
