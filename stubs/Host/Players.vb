' Stand-in for the host's SDK: the player of one model. What belongs to the host's window
' (opening a workspace, a message such as a snapshot request, a reload) is handed on by events.

Imports Belritro.Simplebim.Developer.Core.DataCube
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModelView
Imports Belritro.Simplebim.Developer.Core.DataCube.Identification

Namespace Belritro.Simplebim.Developer.Desktop.Players

    Public Class SingleModelPlayer
        Public Event RowViewSelectionChanged(sender As SingleModelPlayer, e As RowViewSelectionChangedEventArgs)
        Public Event WorkspaceRequested(sender As SingleModelPlayer, workspaceGuid As Guid)
        Public Event MessageSent(sender As SingleModelPlayer, message As MetadataCollection)
        Public Event ActiveModelViewReloaded(sender As SingleModelPlayer, e As EventArgs)

        Public Sub New(model As Model)
            Me.Model = model
        End Sub

        Public ReadOnly Property Model As Model
        Public ReadOnly Property ActiveModelView As IModelViewModule
        Public ReadOnly Property SelectedRowViews As New RowViewCollection

        Public ReadOnly Property ActiveModel As Model
            Get
                Return Model
            End Get
        End Property

        Public ReadOnly Property Cube As Cube
            Get
                Return Model.Cube
            End Get
        End Property

        ''' <summary>
        ''' Gives the module this player, loads its view with the model and makes it active.
        ''' </summary>
        Public Sub ActivateModelView(moduleView As IModelViewModule)
            moduleView.SetPlayer(Me)
            moduleView.ModelView.Load(Model)
            _ActiveModelView = moduleView
        End Sub

        ''' <summary>
        ''' Rebuilds the active view from the model; the stand-in does so whatever the flags say.
        ''' </summary>
        Public Sub ReloadActiveModelView(keepSelection As Boolean, resetView As Boolean)
            ActiveModelView.ModelView.Load(Model)
            RaiseEvent ActiveModelViewReloaded(Me, EventArgs.Empty)
        End Sub

        Public Sub OpenWorkspace(workspaceGuid As Guid)
            RaiseEvent WorkspaceRequested(Me, workspaceGuid)
        End Sub

        Public Sub SendMessage(message As MetadataCollection)
            RaiseEvent MessageSent(Me, message)
        End Sub

        Public Sub SetRowViewSelection(rows As IEnumerable(Of RowView))
            _SelectedRowViews = New RowViewCollection(rows)
            RaiseEvent RowViewSelectionChanged(Me, New RowViewSelectionChangedEventArgs(SelectedRowViews))
        End Sub

        ''' <summary>
        ''' The wrapper the dragged data holds under its type's full name, or an empty one.
        ''' </summary>
        Public Shared Function GetDragDropWrapper(data As IDataObject) As DragDropWrapper
            Return If(TryCast(data.GetData(GetType(DragDropWrapper).FullName), DragDropWrapper), New DragDropWrapper(Nothing))
        End Function
    End Class

    Public Class RowViewSelectionChangedEventArgs
        Inherits EventArgs

        Public Sub New(selection As RowViewCollection)
            Me.Selection = selection
        End Sub

        Public ReadOnly Property Selection As RowViewCollection
    End Class

    ''' <summary>
    ''' What is dragged from the host: a column, or nothing.
    ''' </summary>
    Public Class DragDropWrapper
        Public Sub New(column As ColumnBase)
            Me.Column = column
        End Sub

        Public ReadOnly Property Column As ColumnBase

        Public ReadOnly Property HasColumn As Boolean
            Get
                Return Column IsNot Nothing
            End Get
        End Property
    End Class

End Namespace
