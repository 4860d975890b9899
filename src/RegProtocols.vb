''' <summary>
''' Holds one regex per command frame, each anchored at both ends so only a whole string matches: a
''' leading %, $, # or @, then uppercase-only hex address digits, then fixed fields. For example,
''' "#0A1301" matches the single-channel output pattern as #, address 0A, 1, channel 3 (of 0–7),
''' then 01.
''' </summary>
Module RegProtocols
    Public _regSetPara As New System.Text.RegularExpressions.Regex(_strSetPara)
    Public _regPollPara As New System.Text.RegularExpressions.Regex(_strPollPara)
    Public _regOutOne As New System.Text.RegularExpressions.Regex(_strOutOne)
    Public _regOutAll As New System.Text.RegularExpressions.Regex(_strOutAll)
    Public _regPollStatus As New System.Text.RegularExpressions.Regex(_strPollStatus)
    Private Const _strSetPara As String = "^\%([0-9]|[A-F]){4}40(03|04|05|06|07|08|09|0A)(40|00)$"      '设置参数
    Private Const _strPollPara As String = "^\$([0-9]|[A-F]){2}2$"                                       '轮询参数
    Private Const _strOutOne As String = "^\#([0-9]|[A-F]){2}1[0-7](01|00)$"                             '输出单个通道
    Private Const _strOutAll As String = "^\@([0-9]|[A-F]){2}[01]([0-9]|[A-F])$"                         '输出所有通道
    Private Const _strPollStatus As String = "^\$([0-9]|[A-F]){2}6$"                                      '轮询状态
End Module
