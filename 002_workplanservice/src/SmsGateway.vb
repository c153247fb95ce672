Imports System.Runtime.InteropServices

''' <summary>
''' Declare without a charset modifier marshals strings as ANSI. Input strings go as LPStr; the ByRef
''' String parameters go as VBByRefStr buffers (pass a string of spaces) that the DLL writes back into,
''' a form Mono marshals too. Short parameters are 16-bit, and the return codes mean what each comment
''' lists.
''' </summary>
Public Module SmsGateway

    '短信猫服务
    '初始化连接
    '  参  数：版本信息,模块一般无需考虑;键盘锁端口;串口波特率;手机类型;版本解密信息
    '  返回值：1-短信猫初始化成功；0-初始化失败
    Declare Function Sms_Connection Lib "sms.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal CopyRight As String, ByVal Com_Port As Short, ByVal Com_BaudRate As Short, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef Mobile_Type As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef CopyRightToCOM As String) As Integer

    '发送短消息
    '  参  数：收信人号码;短消息内容
    '  返回值：0:短消息发送失败 1:等待状态 2:短消息发送成功
    Declare Function Sms_Send Lib "sms.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal Sms_TelNum As String, <MarshalAs(UnmanagedType.LPStr)> ByVal Sms_Text As String) As Integer

    '接收短消息
    '  参  数：ReadFlag=1读取未读短信息标志,ReadFlag=0读取所有短信息标志;短消息内容
    '  返回值：1:接收短信息成功 0:接收短信息失败 -1:没有短消息
    Declare Function Sms_Receive Lib "sms.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal Sms_Type As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef Sms_Text As String) As Integer

    '删除短消息
    '  参  数：短消息序号
    '  返回值：1-删除成功 0-删除失败 2-删除所有失败
    Declare Function Sms_Delete Lib "sms.dll" (<MarshalAs(UnmanagedType.LPStr)> ByVal Sms_Index As String) As Integer

    '设置自动删除短信标志
    '  参  数：无
    '  返回值：1-自动删除 0-自动保留
    Declare Function Sms_AutoFlag Lib "sms.dll" () As Integer

    '设置是否保留新收的短信标志
    '  参  数：无
    '  返回值：1-保留 0-不保留
    Declare Function Sms_NewFlag Lib "sms.dll" () As Integer

    '释放短消息模块
    '  参  数：无
    '  返回值：1-成功 0-失败
    Declare Function Sms_Disconnection Lib "sms.dll" () As Integer

End Module
