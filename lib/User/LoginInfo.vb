Namespace User

    ''' <summary> 登录信息, 由主程序设置 </summary>
    Public Class LoginInfo
        Public Shared Property UserName As String
    End Class

End Namespace
