''' <summary>
''' Declares functions exported by adicticidu.dll as VB.NET methods through Declare Ansi, so every
''' String argument and result is marshaled as a single-byte ANSI string and each Integer maps to a
''' 32-bit native int. One delegate type lets the native library call back into managed code with
''' two integers and a string.
''' </summary>
Module adicticidu
    ''' <summary>
    ''' When an instance of this delegate is passed to CIDU_SetCallback, the caller must keep its
    ''' own reference to it for as long as the library may call it, since the garbage collector does
    ''' not track the function pointer the native side holds.
    ''' </summary>
    Public Delegate Sub FCallBack(ByVal LineID As Integer, ByVal ItemID As Integer, ByVal Data As String)
    Public Declare Ansi Sub CIDU_SetCallback Lib "adicticidu.dll" (ByVal ACallback As FCallBack)
    ''' <summary>
    ''' A Boolean result is marshaled by default as a 4-byte Win32 BOOL, so any nonzero native value
    ''' reads as True.
    ''' </summary>
    Public Declare Ansi Function CIDU_StartDevice Lib "adicticidu.dll" () As Boolean
    Public Declare Ansi Function CIDU_StopDevice Lib "adicticidu.dll" () As Boolean
    Public Declare Ansi Function CIDU_GetDeviceCount Lib "adicticidu.dll" () As Integer
    Public Declare Ansi Function CIDU_GetLineCount Lib "adicticidu.dll" () As Integer
    Public Declare Ansi Function CIDU_GetDeviceSerialNo Lib "adicticidu.dll" (ByVal DeviceID As Integer) As String
    Public Declare Ansi Function CIDU_GetLineOfDevice Lib "adicticidu.dll" (ByVal LineID As Integer) As Integer
    Public Declare Ansi Function CIDU_GetCallerID Lib "adicticidu.dll" (ByVal LineID As Integer) As String
    Public Declare Ansi Function CIDU_GetLastCallerID Lib "adicticidu.dll" (ByVal LineID As Integer) As String
    Public Declare Ansi Function CIDU_GetDialDigit Lib "adicticidu.dll" (ByVal LineID As Integer) As String
    Public Declare Ansi Function CIDU_GetLastDialDigit Lib "adicticidu.dll" (ByVal LineID As Integer) As String
    Public Declare Ansi Function CIDU_GetDTMFs Lib "adicticidu.dll" (ByVal LineID As Integer) As String
    Public Declare Ansi Function CIDU_GetLastDTMFs Lib "adicticidu.dll" (ByVal LineID As Integer) As String
    Public Declare Ansi Function CIDU_ClearDTMFs Lib "adicticidu.dll" (ByVal LineID As Integer) As Boolean
    Public Declare Ansi Function CIDU_GetRingCount Lib "adicticidu.dll" (ByVal LineID As Integer) As Integer
    Public Declare Ansi Function CIDU_IsRing Lib "adicticidu.dll" (ByVal LineID As Integer) As Boolean
    Public Declare Ansi Function CIDU_IsPickup Lib "adicticidu.dll" (ByVal LineID As Integer) As Boolean
    Public Declare Ansi Function CIDU_GetTalkTime Lib "adicticidu.dll" (ByVal LineID As Integer) As Integer
    Public Declare Ansi Function CIDU_GetLastTalkTime Lib "adicticidu.dll" (ByVal LineID As Integer) As Integer
    Public Declare Ansi Function CIDU_GetDirection Lib "adicticidu.dll" (ByVal LineID As Integer) As Integer
    Public Declare Ansi Function CIDU_GetLastDirection Lib "adicticidu.dll" (ByVal LineID As Integer) As Integer
    ''' <summary>
    ''' This is the only declaration that takes two line identifiers instead of one.
    ''' </summary>
    Public Declare Ansi Function CIDU_SwapDevice Lib "adicticidu.dll" (ByVal LineID1 As Integer, ByVal LineID2 As Integer) As Boolean

    ''' <summary>
    ''' Code is converted to the system ANSI code page before the call, so characters outside that
    ''' code page may not reach the library unchanged.
    ''' </summary>
    Public Declare Ansi Function CIDU_WritePrivateCode Lib "adicticidu.dll" (ByVal DeviceID As Integer, ByVal Code As String) As Boolean
    Public Declare Ansi Function CIDU_ReadPrivateCode Lib "adicticidu.dll" (ByVal DeviceID As Integer) As String
    Public Declare Ansi Function CIDU_GetFirmwareVersion Lib "adicticidu.dll" (ByVal DeviceID As Integer) As String

End Module
