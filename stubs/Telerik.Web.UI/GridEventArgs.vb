' Stand-in for Telerik UI for ASP.NET AJAX's RadGrid event arguments, as the pages' handlers read them.
Imports System.Web.UI.WebControls

Public Class GridNeedDataSourceEventArgs
    Inherits EventArgs
    Public Sub New(reason As GridRebindReason, isFromDetailTable As Boolean)
        Me.RebindReason = reason
        Me.IsFromDetailTable = isFromDetailTable
    End Sub
    Public ReadOnly Property RebindReason As GridRebindReason
    Public ReadOnly Property IsFromDetailTable As Boolean
End Class

Public Class GridColumnCreatedEventArgs
    Inherits EventArgs
    Public Sub New(column As GridColumn, ownerTableView As GridTableView)
        Me.Column = column
        Me.OwnerTableView = ownerTableView
    End Sub
    Public ReadOnly Property Column As GridColumn
    Public ReadOnly Property OwnerTableView As GridTableView
End Class

Public Class GridItemEventArgs
    Inherits EventArgs
    Public Sub New(item As GridItem)
        Me.Item = item
    End Sub
    Public ReadOnly Property Item As GridItem
End Class

Public Class GridCommandEventArgs
    Inherits CommandEventArgs
    Public Sub New(item As GridItem, args As CommandEventArgs)
        MyBase.New(args)
        Me.Item = item
    End Sub
    Public ReadOnly Property Item As GridItem
    ''' <summary>Set by a handler to stop the grid's own action for the command (edit, update, insert, page…).</summary>
    Public Property Canceled As Boolean
End Class

Public Class GridPageChangedEventArgs
    Inherits GridCommandEventArgs
    Public Sub New(item As GridItem, args As CommandEventArgs, newPageIndex As Integer)
        MyBase.New(item, args)
        Me.NewPageIndex = newPageIndex
    End Sub
    Public ReadOnly Property NewPageIndex As Integer
End Class

Public Class GridPageSizeChangedEventArgs
    Inherits GridCommandEventArgs
    Public Sub New(item As GridItem, args As CommandEventArgs, newPageSize As Integer)
        MyBase.New(item, args)
        Me.NewPageSize = newPageSize
    End Sub
    Public ReadOnly Property NewPageSize As Integer
End Class

Public Class GridDetailTableDataBindEventArgs
    Inherits EventArgs
    Public Sub New(detailTableView As GridTableView)
        Me.DetailTableView = detailTableView
    End Sub
    Public ReadOnly Property DetailTableView As GridTableView
End Class

''' <summary>One change of a batch-edited table: an inserted, updated or deleted row.</summary>
Public Class GridBatchEditingCommand
    ''' <summary>
    ''' Unlike Telerik's GridBatchEditingCommand, which also carries the edited Item and its
    ''' OldValues, this stub keeps only the type, the owner table view and the new values.
    ''' </summary>
    Friend Sub New(type As GridBatchEditingCommandType, ownerTableView As GridTableView, newValues As Hashtable)
        Me.Type = type
        Me.OwnerTableView = ownerTableView
        Me.NewValues = newValues
    End Sub
    Public ReadOnly Property Type As GridBatchEditingCommandType
    Public ReadOnly Property OwnerTableView As GridTableView
    Public ReadOnly Property NewValues As Hashtable
End Class

Public Class GridBatchEditingEventArgs
    Inherits EventArgs
    Friend Sub New(commands As List(Of GridBatchEditingCommand))
        Me.Commands = commands
    End Sub
    Public ReadOnly Property Commands As List(Of GridBatchEditingCommand)
End Class
