' Stand-in for the commercial grid and panel controls (namespaces Syncfusion.*), which need a paid
' licence key: a small working replacement over Windows Forms' own DataGridView and Panel, with
' only the members that Geral uses.

Namespace Syncfusion.Grouping

    ''' <summary>A row of the grid's data.</summary>
    Public Class Record
        Private ReadOnly myLinha As DataRowView

        Public Sub New(ByVal linha As DataRowView)
            myLinha = linha
        End Sub

        Public Function GetValue(ByVal coluna As String) As Object
            Return myLinha(coluna)
        End Function
    End Class

    ''' <summary>The rows that a grid shows.</summary>
    Public Class Table
        Private ReadOnly myGrelha As DataGridView

        Public Sub New(ByVal grelha As DataGridView)
            myGrelha = grelha
        End Sub

        ''' <summary>The current row, or Nothing when no row is current.</summary>
        Public ReadOnly Property CurrentRecord As Record
            Get
                If myGrelha.CurrentRow Is Nothing OrElse myGrelha.CurrentRow.DataBoundItem Is Nothing Then Return Nothing
                Return New Record(CType(myGrelha.CurrentRow.DataBoundItem, DataRowView))
            End Get
        End Property
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms.Grid.Grouping

    ''' <summary>A read-only grid that shows the rows of its DataSource, one picked at a time.</summary>
    Public Class GridGroupingControl
        Inherits DataGridView

        Public ReadOnly TableDescriptor As New GridTableDescriptor(Me)

        Public Sub New()
            [ReadOnly] = True
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
            MultiSelect = False
        End Sub

        Public ReadOnly Property Table As Syncfusion.Grouping.Table
            Get
                Return New Syncfusion.Grouping.Table(Me)
            End Get
        End Property

        Protected Overrides Sub OnDataBindingComplete(ByVal e As DataGridViewBindingCompleteEventArgs)
            MyBase.OnDataBindingComplete(e)
            TableDescriptor.VisibleColumns.Aplicar()
        End Sub

        ' DataGridView makes the first row current when it binds (again when its handle is created):
        ' that is undone, so that no row is current until a person picks one.
        Protected Overrides Sub OnDataSourceChanged(ByVal e As EventArgs)
            MyBase.OnDataSourceChanged(e)
            CurrentCell = Nothing
        End Sub

        Protected Overrides Sub OnHandleCreated(ByVal e As EventArgs)
            MyBase.OnHandleCreated(e)
            CurrentCell = Nothing
        End Sub

        ''' <summary>With no row current, an arrow key makes the first row current.</summary>
        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If CurrentCell Is Nothing AndAlso RowCount > 0 AndAlso (e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Up) Then
                CurrentCell = Rows(0).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                e.Handled = True
                Return
            End If
            MyBase.OnKeyDown(e)
        End Sub
    End Class

    Public Class GridTableDescriptor
        Public ReadOnly VisibleColumns As GridVisibleColumnDescriptorCollection

        Public Sub New(ByVal grelha As DataGridView)
            VisibleColumns = New GridVisibleColumnDescriptorCollection(grelha)
        End Sub
    End Class

    ''' <summary>Remove hides a column, also when the grid builds its columns later.</summary>
    Public Class GridVisibleColumnDescriptorCollection
        Private ReadOnly myGrelha As DataGridView
        Private ReadOnly myEscondidas As New List(Of String)

        Public Sub New(ByVal grelha As DataGridView)
            myGrelha = grelha
        End Sub

        Public Sub Remove(ByVal nome As String)
            myEscondidas.Add(nome)
            Aplicar()
        End Sub

        Friend Sub Aplicar()
            For Each nome As String In myEscondidas
                If myGrelha.Columns.Contains(nome) Then myGrelha.Columns(nome).Visible = False
            Next
        End Sub
    End Class

End Namespace

Namespace Syncfusion.Windows.Forms.Tools

    ''' <summary>A panel with a 3D border on the chosen sides.</summary>
    Public Class GradientPanel
        Inherits Panel
        Implements System.ComponentModel.ISupportInitialize

        Public Property Border3DStyle As Border3DStyle = Border3DStyle.Etched
        Public Property BorderSides As Border3DSide = Border3DSide.All

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, Border3DStyle, BorderSides)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
