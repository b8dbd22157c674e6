' Temporary compile skeleton: the helper that writes these classes deletes this file.
Public Class ClsDgvEx
    Inherits DataGridView
End Class
Public Class DataGridViewDisableButtonColumn
    Inherits DataGridViewButtonColumn
End Class
Partial Class DataGridViewDisableButtonCell
    Public Enabled As Boolean
End Class
Module CrcModule
    Function CalcCrcValue(b As Byte(), s As Integer, c As Integer) As UInt16
    End Function
    Function CheckCRC(p As String, f As Form) As Integer
    End Function
    Function getFileCRC(p As String, f As Form) As UInt16
    End Function
    Function CheckUserFileCRC(p As String, f As Form) As Integer
    End Function
    Function ConvByteToUInt16(a As Byte, b As Byte) As UInt16
    End Function
    Function COnvUInt16ToByte(v As UInt16) As Byte()
    End Function
End Module
