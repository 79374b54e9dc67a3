Imports Foxtable
Imports Xunit

Public Class ExampleTests
    ''' <summary>
    ''' Run turns the spaces into tabs. Rows with fewer values get "" in the missing columns, so
    ''' only 张三 has a saved friend.
    ''' </summary>
    Const Users = "部门 姓名 密码 好友" & vbLf & "销售 张三 a 技术.李四" & vbLf & "技术 李四 2" & vbLf & "技术 王五 3"

    Private Function Run(users As String, user As String, password As String) As String()
        Dim file = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, users.Replace(" ", vbTab))
        Dim out As New IO.StringWriter
        Console.SetOut(out)
        ' After the user and password come the new password "9", then the IP, port, interval and
        ' timeout.
        Example.Main({file, user, password, "9", "127.0.0.1", "8000", "10", "30"})
        Return out.ToString().Trim().Split(vbLf)
    End Function

    <Fact>
    Public Sub EveryJobRuns()
        Assert.Equal({"技术.李四,技术.王五", "OK", "127.0.0.1:8000 10 30 True", "False True", "请选择""张三""的好友",
                      "技术", "技术\李四 ✓", "技术\王五", "技术.李四,技术.王五"}, Run(Users, "销售.张三", "a"))
        ' The password has changed from "a" to "9", which shows the change step saved it.
        Assert.Equal("9", CStr(DataTables("用户").Find("姓名 = '张三'", "", 0)("密码")))
    End Sub

    <Theory>
    <InlineData("销售.张三", "A", "登录密码错误!")>
    <InlineData("销售.赵六", "1", "用户名错误!")>
    Public Sub RefusesWrongLogin(user As String, password As String, message As String)
        ' The change step also fails here, because the same wrong password is passed as the old
        ' one.
        Assert.Equal({message, "原密码不符!"}, Run(Users, user, password).Take(2))
    End Sub

    <Fact>
    Public Sub NothingTickedClearsFriends()
        ' Moving everyone into 张三's department leaves the tree empty, so nothing is ticked.
        Run(Users.Replace("技术 ", "销售 "), "销售.张三", "a")
        Assert.Empty(Tables("用户").Current("好友"))
    End Sub
End Class
