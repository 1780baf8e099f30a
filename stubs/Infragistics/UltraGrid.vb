' Stand-in for the Infragistics WinForms grid that SynoLio's main form uses to show the RFiD
' history: Infragistics.Win.UltraWinGrid.UltraGrid, its InitializeLayout event and the enums the
' form assigns. The grid is a DataGridView, so the bound table really shows.

Namespace Infragistics.Win.UltraWinGrid

    ''' <summary>
    ''' Whether the cells of a column can be edited.
    ''' </summary>
    Public Enum Activation
        ''' <summary>The cells can be edited (the column's starting state).</summary>
        AllowEdit
        ''' <summary>The cells are read-only.</summary>
        NoEdit
    End Enum

    ''' <summary>
    ''' What a click on a cell does. Only stored.
    ''' </summary>
    Public Enum CellClickAction
        ''' <summary>Edit the cell with its text selected.</summary>
        EditAndSelectText
    End Enum

    ''' <summary>
    ''' What a click on a column header does. Only stored; DataGridView sorts on a header click.
    ''' </summary>
    Public Enum HeaderClickAction
        ''' <summary>Sort, on several columns at once.</summary>
        SortMulti
    End Enum

    ''' <summary>
    ''' How far the grid can scroll. Only stored.
    ''' </summary>
    Public Enum ScrollBounds
        ''' <summary>Scroll no further than keeps the grid filled.</summary>
        ScrollToFill
    End Enum

    ''' <summary>
    ''' How the grid redraws while scrolling. Only stored.
    ''' </summary>
    Public Enum ScrollStyle
        ''' <summary>Redraw while the scroll bar moves.</summary>
        Immediate
    End Enum

    ''' <summary>
    ''' Data for the InitializeLayout event. It carries nothing; the form reaches the layout through
    ''' the grid's DisplayLayout.
    ''' </summary>
    Public Class InitializeLayoutEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>
    ''' A grid built on DataGridView. DataBind shows the first table of the DataSet given to
    ''' DataSource and then raises InitializeLayout, when the table's columns exist and can be set
    ''' up by key through DisplayLayout.Bands(0).Columns.
    ''' </summary>
    Public Class UltraGrid
        Inherits DataGridView

        Private m_objDataSource As Object
        Private ReadOnly m_objDisplayLayout As GridLayout

        ''' <summary>
        ''' Raised by DataBind once the bound table's columns exist.
        ''' </summary>
        Public Event InitializeLayout(ByVal sender As Object, ByVal e As InitializeLayoutEventArgs)

        ''' <summary>
        ''' Creates an empty grid with its layout settings.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            m_objDisplayLayout = New GridLayout(Me)
        End Sub

        ''' <summary>
        ''' The grid's layout: appearance, override settings and the band whose columns are set up.
        ''' </summary>
        Public ReadOnly Property DisplayLayout As GridLayout
            Get
                Return m_objDisplayLayout
            End Get
        End Property

        ''' <summary>
        ''' The data to show, normally a DataSet. It is only stored here; DataBind shows it.
        ''' </summary>
        Public Shadows Property DataSource As Object
            Get
                Return m_objDataSource
            End Get
            Set(ByVal value As Object)
                m_objDataSource = value
            End Set
        End Property

        ''' <summary>
        ''' Binds the DataGridView to the first table of the DataSet in DataSource (any other source
        ''' as it is), which makes its columns, and then raises InitializeLayout.
        ''' </summary>
        Public Sub DataBind()
            Dim objList As Object = m_objDataSource
            If TypeOf objList Is DataSet Then
                objList = CType(objList, DataSet).Tables(0)
            End If

            ' A DataGridView makes its columns only through a binding context, and it has none while
            ' it is not on a form. One of its own lets the columns exist at once.
            If Me.BindingContext Is Nothing Then
                Me.BindingContext = New BindingContext
            End If

            MyBase.DataSource = objList

            RaiseEvent InitializeLayout(Me, New InitializeLayoutEventArgs)
        End Sub

    End Class

End Namespace
