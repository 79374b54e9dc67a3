' Plays the host's part: opens the users table, raises the user code's events and prints what comes back.
Imports Foxtable
Imports Foxtable.WinForm

Public Module Example
    Public Sub Main(args As String())
        ' args(0) is the path of a tab-separated file whose first line names the columns; the
        ' first data row becomes the current user row that the friends steps read and write.
        Open("用户", args(0))
        ' args(1) must be "department.name". A successful login prints the buddies joined by
        ' commas, and a failed one prints the error message.
        Dim login As New Server_UserLoggingEventArgs With {.UserName = args(1), .Password = args(2)}
        UserCode.Server_UserLogging(login)
        Console.WriteLine(If(login.Success, String.Join(",", login.Buddies), login.Message))
        ' The old password is args(2) again, so the change succeeds only for a user whose login
        ' password also matched.
        Dim change As New Server_ChangeUserPasswordEventArgs With {.UserName = args(1), .OldPassword = args(2), .NewPassword = args(3)}
        UserCode.Server_UserChangePassword(change)
        Console.WriteLine(change.ReturnMessage)

        Dim server As New ControlEventArgs With {.Form = New Form}
        Dim names = {"txtIP", "txtPort", "txtInterval", "txtTimeOut"}
        ' Arguments 4 to 7 fill the boxes in order: IP, port, heartbeat interval and heartbeat
        ' timeout.
        For i = 0 To 3
            server.Form.Controls(names(i)) = New Control With {.Value = args(4 + i)}
        Next
        UserCode.StartServer(server)
        Console.WriteLine($"{QQServer.ServerIP}:{QQServer.ServerPort} {QQServer.HeartbeatInterval} {QQServer.HeartbeatTimeout} {QQServer.Running}")
        UserCode.StopServer(server)
        UserCode.CloseForm(server)
        Console.WriteLine($"{QQServer.Running} {server.Form.Closed}")

        Dim friends As New ControlEventArgs With {.Form = New Form}
        Dim tree As New TreeView
        friends.Form.Controls("Label1") = New Control
        friends.Form.Controls("TreeView1") = tree
        UserCode.FriendsFormOpened(friends)
        Console.WriteLine(friends.Form.Controls("Label1").Text)
        ' Saved friends arrive pre-ticked and print with a tick. Every node is then ticked, so the
        ' save stores every user shown in the tree.
        For Each node In tree.AllNodes
            Console.WriteLine(node.FullName & If(node.Checked, " ✓", ""))
            node.Checked = True
        Next
        UserCode.SaveFriendsAndClose(friends)
        Console.WriteLine(Tables("用户").Current("好友"))
    End Sub
End Module
