' Handles a server control panel and a friend-picker form. The picker lists users outside the
' current user's department. It ticks the friends stored in that user's 好友 field as
' comma-separated department.name pairs, and on save writes the ticked names back in the same
' format.
Option Compare Text

Imports Foxtable
Imports Foxtable.WinForm


Partial Public Module UserCode

    Sub StartServer(ByVal e As Foxtable.ControlEventArgs)
        '开始
        QQServer.ServerIP = e.Form.Controls("txtIP").Value
        QQServer.ServerPort = e.Form.Controls("txtPort").Value
        QQServer.HeartbeatInterval = e.Form.Controls("txtInterval").Value
        QQServer.HeartbeatTimeout = e.Form.Controls("txtTimeOut").Value
        QQServer.Start()
    End Sub

    Sub StopServer(ByVal e As Foxtable.ControlEventArgs)
        '停止
        QQServer.Stop()
    End Sub


    Sub SaveFriendsAndClose(ByVal e As Foxtable.ControlEventArgs)
        '关闭
        Dim strFriend As String
        Dim treeview1 As TreeView
        Dim node As TreeNode

        treeview1 = e.Form.Controls("TreeView1")
        ' Level-1 nodes are names under department roots. FullName "dept\name" becomes
        ' "dept.name", and each is appended after a comma.
        For Each node In treeview1.AllNodes
            If node.Checked AndAlso node.Level = 1 Then
                strFriend = strFriend & "," & node.FullName.Replace("\", ".")
            End If
        Next

        ' If nothing is ticked, the saved friend list is cleared.
        If strFriend > "" Then
            ' Trim strips the leading comma, so ",A.x,B.y" becomes "A.x,B.y".
            Tables("用户").Current.Item("好友") = strFriend.Trim(",")
        Else
            Tables("用户").Current.Item("好友") = ""
        End If
        e.Form.Close()
    End Sub

    Sub FriendsFormOpened(ByVal e As Foxtable.FormEventArgs)
        '窗体打开
        Dim row As Row = Tables("用户").Current
        Dim treeview1 As TreeView = e.Form.Controls("TreeView1")
        e.Form.Controls("Label1").Text = "请选择""" & row.Item("姓名") & """的好友"

        ' Because the user's own department is filtered out, stored friends from that department
        ' are never ticked, so the next save drops them.
        treeview1.BuildTree("用户", "部门|姓名", "部门 <> '" & row.Item("部门") & "'", "")

        Dim str, strGroup() As String
        For Each str In CType(row.Item("好友").Split(","), String())
            strGroup = str.Split(".")
            ' Entries whose department or name no longer appears in the tree are skipped.
            If treeview1.Nodes.Contains(strGroup(0)) AndAlso treeview1.Nodes(strGroup(0)).Nodes.Contains(strGroup(1)) Then
                treeview1.Nodes(strGroup(0)).Nodes(strGroup(1)).Checked = True
            End If
        Next
    End Sub

    Sub CloseForm(ByVal e As Foxtable.ControlEventArgs)
        e.Form.Close()
    End Sub

End Module
