' Stand-in for the Infragistics WinForms grid layout that SynoLio's main form sets up: the
' UltraGrid's DisplayLayout with its override and group-by box settings, and Bands(0).Columns("key")
' with the column settings the form changes. Settings with a simple DataGridView counterpart are
' applied to the grid (background colour, header text alignment, row selectors, read-only, width,
' caption, format and auto-size); the others are only stored.

Namespace Infragistics.Win.UltraWinGrid

    ''' <summary>
    ''' The layout of an UltraGrid, reached through its DisplayLayout.
    ''' </summary>
    Public Class GridLayout

        Private ReadOnly m_objGrid As UltraGrid
        Private ReadOnly m_objOverride As GridOverride
        Private ReadOnly m_objGroupByBox As New GroupByBoxSettings
        Private ReadOnly m_objBands As GridBandList
        Private m_objAppearance As Global.Infragistics.Win.Appearance

        ''' <summary>
        ''' Creates the layout of objGrid.
        ''' </summary>
        Friend Sub New(ByVal objGrid As UltraGrid)
            m_objGrid = objGrid
            m_objOverride = New GridOverride(objGrid)
            m_objBands = New GridBandList(objGrid)
        End Sub

        ''' <summary>
        ''' The grid's appearance. Setting it applies its BackColor, when set, as the grid's
        ''' background colour; its other settings are only stored.
        ''' </summary>
        Public Property Appearance As Global.Infragistics.Win.Appearance
            Get
                Return m_objAppearance
            End Get
            Set(ByVal value As Global.Infragistics.Win.Appearance)
                m_objAppearance = value
                If value IsNot Nothing AndAlso Not value.BackColor.IsEmpty Then
                    m_objGrid.BackgroundColor = value.BackColor
                End If
            End Set
        End Property

        ''' <summary>
        ''' Border style of the grid. Only stored.
        ''' </summary>
        Public Property BorderStyle As UIElementBorderStyle

        ''' <summary>
        ''' Whether a caption shows above the grid. Only stored; the DataGridView has no caption.
        ''' </summary>
        Public Property CaptionVisible As DefaultableBoolean

        ''' <summary>
        ''' Settings of the group-by box. Only stored; the DataGridView has no group-by box.
        ''' </summary>
        Public ReadOnly Property GroupByBox As GroupByBoxSettings
            Get
                Return m_objGroupByBox
            End Get
        End Property

        ''' <summary>
        ''' Most column scroll regions the user can make. Only stored.
        ''' </summary>
        Public Property MaxColScrollRegions As Integer

        ''' <summary>
        ''' Most row scroll regions the user can make. Only stored.
        ''' </summary>
        Public Property MaxRowScrollRegions As Integer

        ''' <summary>
        ''' Settings that apply to all rows, cells and headers of the grid.
        ''' </summary>
        Public ReadOnly Property Override As GridOverride
            Get
                Return m_objOverride
            End Get
        End Property

        ''' <summary>
        ''' How far the grid can scroll. Only stored.
        ''' </summary>
        Public Property ScrollBounds As Global.Infragistics.Win.UltraWinGrid.ScrollBounds

        ''' <summary>
        ''' How the grid redraws while scrolling. Only stored.
        ''' </summary>
        Public Property ScrollStyle As Global.Infragistics.Win.UltraWinGrid.ScrollStyle

        ''' <summary>
        ''' The grid's bands. Band 0 is the bound table.
        ''' </summary>
        Public ReadOnly Property Bands As GridBandList
            Get
                Return m_objBands
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Settings of the grid's group-by box, reached through DisplayLayout.GroupByBox. Only stored.
    ''' </summary>
    Public Class GroupByBoxSettings


        ''' <summary>
        ''' Appearance of the box. Only stored.
        ''' </summary>
        Public Property Appearance As Global.Infragistics.Win.Appearance

        ''' <summary>
        ''' Appearance of the band labels in the box. Only stored.
        ''' </summary>
        Public Property BandLabelAppearance As Global.Infragistics.Win.Appearance

        ''' <summary>
        ''' Border style of the box. Only stored.
        ''' </summary>
        Public Property BorderStyle As UIElementBorderStyle

        ''' <summary>
        ''' Appearance of the prompt text in the box. Only stored.
        ''' </summary>
        Public Property PromptAppearance As Global.Infragistics.Win.Appearance

    End Class

    ''' <summary>
    ''' Settings for all rows, cells and headers of the grid, reached through DisplayLayout.Override.
    ''' HeaderAppearance and RowSelectors are applied to the DataGridView; the rest are only stored.
    ''' </summary>
    Public Class GridOverride

        Private ReadOnly m_objGrid As UltraGrid
        Private m_objHeaderAppearance As Global.Infragistics.Win.Appearance
        Private m_objRowSelectors As DefaultableBoolean

        ''' <summary>
        ''' Creates the override settings of objGrid.
        ''' </summary>
        Friend Sub New(ByVal objGrid As UltraGrid)
            m_objGrid = objGrid
        End Sub

        ''' <summary>
        ''' Appearance of the active cell. Only stored.
        ''' </summary>
        Public Property ActiveCellAppearance As Global.Infragistics.Win.Appearance

        ''' <summary>
        ''' Appearance of the active row. Only stored.
        ''' </summary>
        Public Property ActiveRowAppearance As Global.Infragistics.Win.Appearance

        ''' <summary>
        ''' Border style of the cells. Only stored.
        ''' </summary>
        Public Property BorderStyleCell As UIElementBorderStyle

        ''' <summary>
        ''' Border style of the rows. Only stored.
        ''' </summary>
        Public Property BorderStyleRow As UIElementBorderStyle

        ''' <summary>
        ''' Appearance of the card area. Only stored.
        ''' </summary>
        Public Property CardAreaAppearance As Global.Infragistics.Win.Appearance

        ''' <summary>
        ''' Appearance of the cells. Only stored.
        ''' </summary>
        Public Property CellAppearance As Global.Infragistics.Win.Appearance

        ''' <summary>
        ''' What a click on a cell does. Only stored.
        ''' </summary>
        Public Property CellClickAction As Global.Infragistics.Win.UltraWinGrid.CellClickAction

        ''' <summary>
        ''' Space between a cell's border and its text, in pixels. Only stored.
        ''' </summary>
        Public Property CellPadding As Integer

        ''' <summary>
        ''' Appearance of group-by rows. Only stored.
        ''' </summary>
        Public Property GroupByRowAppearance As Global.Infragistics.Win.Appearance

        ''' <summary>
        ''' Appearance of the column headers. Setting it applies its text alignment to the
        ''' DataGridView's column headers (an empty vertical part means middle).
        ''' </summary>
        Public Property HeaderAppearance As Global.Infragistics.Win.Appearance
            Get
                Return m_objHeaderAppearance
            End Get
            Set(ByVal value As Global.Infragistics.Win.Appearance)
                m_objHeaderAppearance = value
                If value IsNot Nothing Then
                    ' DataGridViewContentAlignment has the same values as ContentAlignment.
                    m_objGrid.ColumnHeadersDefaultCellStyle.Alignment = CType(value.GetContentAlignment("Middle"), DataGridViewContentAlignment)
                End If
            End Set
        End Property

        ''' <summary>
        ''' What a click on a column header does. Only stored.
        ''' </summary>
        Public Property HeaderClickAction As Global.Infragistics.Win.UltraWinGrid.HeaderClickAction

        ''' <summary>
        ''' Look of the column headers. Only stored.
        ''' </summary>
        Public Property HeaderStyle As Global.Infragistics.Win.HeaderStyle

        ''' <summary>
        ''' Appearance of the rows. Only stored.
        ''' </summary>
        Public Property RowAppearance As Global.Infragistics.Win.Appearance

        ''' <summary>
        ''' Whether row selectors show at the left of the rows. False hides the DataGridView's row
        ''' headers; Default and True show them.
        ''' </summary>
        Public Property RowSelectors As DefaultableBoolean
            Get
                Return m_objRowSelectors
            End Get
            Set(ByVal value As DefaultableBoolean)
                m_objRowSelectors = value
                m_objGrid.RowHeadersVisible = (value <> DefaultableBoolean.False)
            End Set
        End Property

        ''' <summary>
        ''' Appearance of the template row for adding rows. Only stored.
        ''' </summary>
        Public Property TemplateAddRowAppearance As Global.Infragistics.Win.Appearance

    End Class

    ''' <summary>
    ''' The grid's bands, reached through DisplayLayout.Bands. The grid shows one table, so there is
    ''' only band 0.
    ''' </summary>
    Public Class GridBandList

        Private ReadOnly m_objBand As GridBand

        ''' <summary>
        ''' Creates the band list of objGrid.
        ''' </summary>
        Friend Sub New(ByVal objGrid As UltraGrid)
            m_objBand = New GridBand(objGrid)
        End Sub

        ''' <summary>
        ''' The band at intIndex; only 0 exists.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal intIndex As Integer) As GridBand
            Get
                If intIndex <> 0 Then
                    Throw New ArgumentOutOfRangeException("intIndex", intIndex, "The grid has only band 0.")
                End If
                Return m_objBand
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A band of the grid: the bound table.
    ''' </summary>
    Public Class GridBand

        Private ReadOnly m_objColumns As GridColumnList

        ''' <summary>
        ''' Creates the band of objGrid.
        ''' </summary>
        Friend Sub New(ByVal objGrid As UltraGrid)
            m_objColumns = New GridColumnList(objGrid)
        End Sub

        ''' <summary>
        ''' The band's columns, by key.
        ''' </summary>
        Public ReadOnly Property Columns As GridColumnList
            Get
                Return m_objColumns
            End Get
        End Property

    End Class

    ''' <summary>
    ''' The columns of a band, reached by key: the name of the bound table's column.
    ''' </summary>
    Public Class GridColumnList

        Private ReadOnly m_objGrid As UltraGrid

        ''' <summary>
        ''' Creates the column list of objGrid.
        ''' </summary>
        Friend Sub New(ByVal objGrid As UltraGrid)
            m_objGrid = objGrid
        End Sub

        ''' <summary>
        ''' The column whose key (the DataGridView column's name, ignoring case) is strKey. Throws an
        ''' ArgumentException when the grid has no such column, for example before DataBind.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal strKey As String) As GridColumn
            Get
                For Each objColumn As DataGridViewColumn In m_objGrid.Columns
                    If String.Equals(objColumn.Name, strKey, StringComparison.OrdinalIgnoreCase) Then
                        Return New GridColumn(objColumn)
                    End If
                Next
                Throw New ArgumentException("The grid has no column with the key '" & strKey & "'.", "strKey")
            End Get
        End Property

    End Class

    ''' <summary>
    ''' A column of the grid. Its settings act on the underlying DataGridViewColumn, so they last
    ''' until the next DataBind makes new columns.
    ''' </summary>
    Public Class GridColumn

        Private ReadOnly m_objColumn As DataGridViewColumn

        ''' <summary>
        ''' Wraps objColumn.
        ''' </summary>
        Friend Sub New(ByVal objColumn As DataGridViewColumn)
            m_objColumn = objColumn
        End Sub

        ''' <summary>
        ''' The column's header.
        ''' </summary>
        Public ReadOnly Property Header As GridColumnHeader
            Get
                Return New GridColumnHeader(m_objColumn)
            End Get
        End Property

        ''' <summary>
        ''' Width of the column in pixels.
        ''' </summary>
        Public Property Width As Integer
            Get
                Return m_objColumn.Width
            End Get
            Set(ByVal value As Integer)
                m_objColumn.Width = value
            End Set
        End Property

        ''' <summary>
        ''' Whether the column's cells can be edited: NoEdit makes the column read-only.
        ''' </summary>
        Public Property CellActivation As Activation
            Get
                If m_objColumn.ReadOnly Then
                    Return Activation.NoEdit
                End If
                Return Activation.AllowEdit
            End Get
            Set(ByVal value As Activation)
                m_objColumn.ReadOnly = (value = Activation.NoEdit)
            End Set
        End Property

        ''' <summary>
        ''' Format string for the cells' values, for example "HH:mm:ss" for a DateTime column.
        ''' </summary>
        Public Property Format As String
            Get
                Return m_objColumn.DefaultCellStyle.Format
            End Get
            Set(ByVal value As String)
                m_objColumn.DefaultCellStyle.Format = value
            End Set
        End Property

        ''' <summary>
        ''' Sets the column's width to fit its header and all its cells.
        ''' </summary>
        Public Sub PerformAutoResize()
            m_objColumn.DataGridView.AutoResizeColumn(m_objColumn.Index, DataGridViewAutoSizeColumnMode.AllCells)
        End Sub

    End Class

    ''' <summary>
    ''' The header of a grid column.
    ''' </summary>
    Public Class GridColumnHeader

        Private ReadOnly m_objColumn As DataGridViewColumn

        ''' <summary>
        ''' Wraps the header of objColumn.
        ''' </summary>
        Friend Sub New(ByVal objColumn As DataGridViewColumn)
            m_objColumn = objColumn
        End Sub

        ''' <summary>
        ''' Text shown in the header.
        ''' </summary>
        Public Property Caption As String
            Get
                Return m_objColumn.HeaderText
            End Get
            Set(ByVal value As String)
                m_objColumn.HeaderText = value
            End Set
        End Property

    End Class

End Namespace
