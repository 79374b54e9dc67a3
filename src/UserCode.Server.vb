Option Compare Text

Imports Foxtable

Public Module UserCode
    Public Sub Server_UserLogging(ByVal e As Server_UserLoggingEventArgs)
        Dim n As String = e.UserName
        ' The appended "." makes Split return at least two parts, so "销售" gives ("销售", "") and
        ' uid(1) always exists. Any parts after the second are ignored.
        Dim uid() As String = (n & ".").Split(".")
        ' Single quotes are doubled so a name cannot end the filter literal early. Find returns
        ' the first match or Nothing.
        Dim dr As DataRow = DataTables("用户").Find("部门 = '" & uid(0).Replace("'", "''") & "' And 姓名 = '" & uid(1).Replace("'", "''") & "'", "", 0)
        If dr Is Nothing Then
            e.Message = "用户名错误!"
        ElseIf Not dr("密码").Equals(e.Password) Then
            e.Message = "登录密码错误!"
        Else
            '验证成功，可以登录
            e.Success = True
            'Buddies表示好友列表，一个记录就表示一个好友，一定不能包含登录用户本身!
            For Each drs As DataRow In DataTables("用户").DataRows
                Dim v As String = drs("部门") & "." & drs("姓名")
                ' This `<>` follows Option Compare Text, so the logged-in user is left out even if
                ' the typed name differs in case.
                If v <> e.UserName Then e.Buddies.Add(v)
            Next
        End If
    End Sub

    Public Sub Server_UserChangePassword(ByVal e As Server_ChangeUserPasswordEventArgs)
        Dim n As String = e.UserName
        Dim uid() As String = (n & ".").Split(".")
        Dim dr As DataRow = DataTables("用户").Find("部门 = '" & uid(0).Replace("'", "''") & "' And 姓名 = '" & uid(1).Replace("'", "''") & "'", "", 0)
        ' An unknown user and a wrong old password both give the same message.
        If dr Is Nothing OrElse Not dr("密码").Equals(e.OldPassword) Then
            e.ReturnMessage = "原密码不符!"
        Else
            dr("密码") = e.NewPassword
            dr.Save()
            e.ReturnMessage = "OK"
        End If
    End Sub
End Module

Namespace My
    Partial Friend Class MyApplication
    End Class
End Namespace
