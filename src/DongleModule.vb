''' <summary>
''' Declares the native entry points and result codes for a ROCKEY2 hardware key library. Each
''' function is bound twice, to an x86 and an x64 DLL, and both bindings alias the same export, so
''' callers pick the pair that matches the process bitness. RY2_Open fills a handle through its
''' ByRef argument, and GenUID, Read, Write and Close take that handle. Integer results are compared
''' against the codes below.
''' </summary>
Module DongleModule
    ''' <summary>
    ''' These Short values widen implicitly to the Integer parameters they are passed to.
    ''' </summary>
    Public Const AUTO_MODE As Short = 0
    Public Const HID_MODE As Short = -1

    ''' <summary>
    ''' Passed as the Integer isProtect argument of RY2_GenUID; the Short widens implicitly.
    ''' </summary>
    Public Const ROCKEY2_DISABLE_WRITE_PROTECT As Short = 0
    Public Const ROCKEY2_ENSABLE_WRITE_PROTECT As Short = 1

    ''' <summary>
    ''' Success is a Short 0, while the failure codes are Integer; comparing an Integer result with
    ''' it works through widening.
    ''' </summary>
    Public Const RY2ERR_SUCCESS As Short = 0                        '成功

    'RY2API相关错误，从V2.6版开始，错误码均改到-5有效数字，
    Public Const RY2ERR_NO_SUCH_DEVICE As Integer = -1609564159 '没有搜索到指定的设备，可能是设备没有插上或者打不开等
    Public Const RY2ERR_NOT_OPENED_DEVICE As Integer = -1609564158   '设备没有打开
    Public Const RY2ERR_WRONG_UID As Integer = -1609564157        '错误的PID
    Public Const RY2ERR_WRONG_INDEX As Integer = -1609564156        '错误的INDEX
    Public Const RY2ERR_TOO_LONG_SEED As Integer = -1609564155        '传入的SEED超长
    Public Const RY2ERR_WRITE_PROTECT As Integer = -1609564154 '写保护状态下写操作
    Public Const RY2ERR_OPEN_DEVICE As Integer = -1609564153        '打开设备失败。通常是设备已失联
    Public Const RY2ERR_READ_REPORT As Integer = -1609564152        '读设备时失败
    Public Const RY2ERR_WRITE_REPORT As Integer = -1609564151       '写设备失败
    Public Const RY2ERR_SETUP_DI_GET_DEVICE_INTERFACE_DETAIL As Integer = -1609564150 'API内部错误
    Public Const RY2ERR_GET_ATTRIBUTES As Integer = -1609564149       '调用系统函数失败
    Public Const RY2ERR_GET_PREPARSED_DATA As Integer = -1609564148   '调用系统函数失败
    Public Const RY2ERR_GETCAPS As Integer = -1609564147              '调用系统函数失败
    Public Const RY2ERR_FREE_PREPARSED_DATA As Integer = -1609564146 '调用系统函数失败
    Public Const RY2ERR_FLUSH_QUEUE As Integer = -1609564145          '调用系统函数失败
    Public Const RY2ERR_SETUP_DI_CLASS_DEVS As Integer = -1609564144  '调用系统函数失败
    Public Const RY2ERR_GET_SERIAL As Integer = -1609564143           '调用系统函数失败
    Public Const RY2ERR_GET_PRODUCT_STRING As Integer = -1609564142   '调用系统函数失败
    Public Const RY2ERR_TOO_LONG_DEVICE_DETAIL As Integer = -1609564141           '调用系统函数失败
    Public Const RY2ERR_UNKNOWN_DEVICE As Integer = -1609564128       '不是正确的rockey设备
    Public Const RY2ERR_VERIFY As Integer = -1609564127             '验证错误
    Public Const RY2ERR_UNKNOWN_ERROR As Integer = -1609498625

    ''' <summary>
    ''' A Declare binds only on first call, so the variant for the other bitness is never loaded
    ''' unless called, and calling it fails to load the DLL.
    ''' </summary>
    Declare Function RY2_Find_x86 Lib "ROCKEY2x86.DLL" Alias "RY2_Find" () As Integer
    Declare Function RY2_Find_x64 Lib "ROCKEY2x64.DLL" Alias "RY2_Find" () As Integer
    ''' <summary>
    ''' On success, hid receives the handle the later calls take.
    ''' </summary>
    Declare Function RY2_Open_x86 Lib "ROCKEY2x86.DLL" Alias "RY2_Open" (ByVal mode As Integer, ByVal uid As Integer, ByRef hid As Integer) As Integer
    Declare Function RY2_Open_x64 Lib "ROCKEY2x64.DLL" Alias "RY2_Open" (ByVal mode As Integer, ByVal uid As Integer, ByRef hid As Integer) As Integer
    Declare Sub RY2_Close_x86 Lib "ROCKEY2x86.DLL" Alias "RY2_Close" (ByVal handle As Integer)
    Declare Sub RY2_Close_x64 Lib "ROCKEY2x64.DLL" Alias "RY2_Close" (ByVal handle As Integer)
    ''' <summary>
    ''' uid receives the generated value; a seed that is too long is reported as
    ''' RY2ERR_TOO_LONG_SEED.
    ''' </summary>
    Declare Function RY2_GenUID_x86 Lib "ROCKEY2x86.DLL" Alias "RY2_GenUID" (ByVal handle As Integer, ByRef uid As Integer, ByVal seed As String, ByVal isProtect As Integer) As Integer
    Declare Function RY2_GenUID_x64 Lib "ROCKEY2x64.DLL" Alias "RY2_GenUID" (ByVal handle As Integer, ByRef uid As Integer, ByVal seed As String, ByVal isProtect As Integer) As Integer
    ''' <summary>
    ''' The native side reads block_index and the buffer string.
    ''' </summary>
    Declare Function RY2_Read_x86 Lib "ROCKEY2x86.DLL" Alias "RY2_Read" (ByVal handle As Integer, ByVal block_index As Short, ByVal buffer512 As String) As Integer
    Declare Function RY2_Read_x64 Lib "ROCKEY2x64.DLL" Alias "RY2_Read" (ByVal handle As Integer, ByVal block_index As Short, ByVal buffer512 As String) As Integer
    ''' <summary>
    ''' Expect RY2ERR_WRITE_PROTECT here when the key is in write-protect state.
    ''' </summary>
    Declare Function RY2_Write_x86 Lib "ROCKEY2x86.DLL" Alias "RY2_Write" (ByVal handle As Integer, ByVal block_index As Short, ByVal buffer512 As String) As Integer
    Declare Function RY2_Write_x64 Lib "ROCKEY2x64.DLL" Alias "RY2_Write" (ByVal handle As Integer, ByVal block_index As Short, ByVal buffer512 As String) As Integer
End Module
