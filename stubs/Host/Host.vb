' A plain stand-in for the host program that runs the user code: its tables, forms and chat server.
Namespace Foxtable
    Public Module Host
        Public DataTables As New Dictionary(Of String, DataTable)
        Public Tables As New Dictionary(Of String, Table)

        Public Sub Open(name As String, fileName As String)
            Dim lines = IO.File.ReadAllLines(fileName)
            Dim dt As New DataTable
            For Each c In lines(0).Split(vbTab)
                dt.Columns.Add(c).DefaultValue = ""
            Next
            For Each line In lines.Skip(1)
                dt.Rows.Add(line.Split(vbTab))
            Next
            DataTables(name) = dt
            Tables(name) = New Table With {.Current = dt.Rows(0)}
        End Sub
    End Module

    Public Class DataTable
        Inherits Data.DataTable
        Public ReadOnly Property DataRows As Data.DataRowCollection = Rows

        Protected Overrides Function NewRowFromBuilder(builder As Data.DataRowBuilder) As Data.DataRow
            Return New Row(builder)
        End Function

        Public Function Find(filter As String, sort As String, index As Integer) As DataRow
            Return [Select](filter, sort).ElementAtOrDefault(index)
        End Function
    End Class

    Public Class DataRow
        Inherits Data.DataRow

        Public Sub New(builder As Data.DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>
        ''' This stub's Save only calls AcceptChanges, so a new password stays in memory and the
        ''' file is not rewritten, whereas Foxtable's Save stores the row in its data source.
        ''' </summary>
        Public Sub Save()
            AcceptChanges()
        End Sub
    End Class

    Public Class Row
        Inherits DataRow

        Public Sub New(builder As Data.DataRowBuilder)
            MyBase.New(builder)
        End Sub
    End Class

    Public Class Table
        Public Current As Row
    End Class

    Public Class Server_UserLoggingEventArgs
        Public UserName, Password, Message As String
        Public Success As Boolean
        Public Buddies As New List(Of String)
    End Class

    Public Class Server_ChangeUserPasswordEventArgs
        Public UserName, OldPassword, NewPassword, ReturnMessage As String
    End Class

    Public Class FormEventArgs
        Public Form As WinForm.Form
    End Class

    Public Class ControlEventArgs
        Inherits FormEventArgs
    End Class

    Public Module QQServer
        Public ServerIP As String
        Public ServerPort, HeartbeatInterval, HeartbeatTimeout As Integer
        Public Running As Boolean

        ''' <summary>
        ''' Start and Stop here only flip Running, and the four settings are never read; Foxtable's
        ''' QQServer actually runs a chat server.
        ''' </summary>
        Public Sub Start()
            Running = True
        End Sub

        Public Sub [Stop]()
            Running = False
        End Sub
    End Module
End Namespace

Namespace Foxtable.WinForm
    Public Class Form
        Public Controls As New Dictionary(Of String, Control)
        Public Closed As Boolean

        Public Sub Close()
            Closed = True
        End Sub
    End Class

    Public Class Control
        Public Value As Object
        Public Text As String
    End Class

    Public Class TreeNode
        Public Name, FullName As String
        Public Level As Integer
        Public Checked As Boolean
        Public Nodes As New TreeNodeCollection
    End Class

    Public Class TreeNodeCollection
        Inherits ObjectModel.KeyedCollection(Of String, TreeNode)

        Protected Overrides Function GetKeyForItem(node As TreeNode) As String
            Return node.Name
        End Function
    End Class

    Public Class TreeView
        Inherits Control
        Public Nodes As New TreeNodeCollection

        Public Function AllNodes() As IEnumerable(Of TreeNode)
            Return Nodes.SelectMany(Function(n) n.Nodes.Prepend(n))
        End Function

        Public Sub BuildTree(tableName As String, columns As String, filter As String, sort As String)
            Dim c = columns.Split("|")
            Nodes.Clear()
            For Each r In DataTables(tableName).Select(filter, sort)
                Dim a As String = r(c(0)), b As String = r(c(1))
                If Not Nodes.Contains(a) Then Nodes.Add(New TreeNode With {.Name = a, .FullName = a})
                Nodes(a).Nodes.Add(New TreeNode With {.Name = b, .FullName = a & "\" & b, .Level = 1})
            Next
        End Sub
    End Class
End Namespace
