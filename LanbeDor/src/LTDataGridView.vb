' Hosts a DataGridView (LTDataGrid) with its own vertical scroll bar (LTVScrollBar), first and
' last buttons and a record tooltip, and fills it from an LTDataSet. Rows load either all at once
' or one page at a time, depending on Paginado. Setting LTDataSource loads the data through
' CargarDatosGrid. Clicks, arrow and page keys, the wheel, the scroll bar, the buttons and
' Primero/Siguiente/Anterior/Ultimo all turn into a 1-based absolute record number passed to
' IrARegistro. IrARegistro reloads the page if needed, selects the row and extends the selection
' to rows sharing the value in column IdCeldaGrupo. In paged mode the grid's "RowNumber" column
' maps each shown row back to its absolute record number, and mTotalRegistros, mPaginaActual,
' mRegistrosPorPagina and RegistroActualPag are the state every path shares.
Imports TorlaRia
Public Class LTDataGridView

    ''' <summary>
    ''' Upper bound for all navigation. In paged mode it is the source's full Count; otherwise it is
    ''' the row count of the loaded table. Siguiente, Ultimo, the Down key and the wheel all compare
    ''' against it.
    ''' </summary>
    Public mTotalRegistros As Integer = 0
    ''' <summary>
    ''' Number of pages, computed as the ceiling of mTotalRegistros divided by mRegistrosPorPagina
    ''' when the data is loaded.
    ''' </summary>
    Private mTotalPaginas As Integer = 0
    ''' <summary>
    ''' 1-based number of the page currently bound to the grid. IrARegistro compares it with the
    ''' target page to decide whether a reload is needed.
    ''' </summary>
    Private mPaginaActual As Integer = 1
    ''' <summary>
    ''' Page size used when requesting pages and as the scroll bar's LargeChange. In non-paged mode
    ''' IrARegistro overwrites it with the grid row count minus one.
    ''' </summary>
    Private mRegistrosPorPagina As Integer = 15
    ''' <summary>
    ''' 1-based position of the selected row inside the loaded rows, so the grid row index is this
    ''' value minus one.
    ''' </summary>
    Private mRegistroActualPag As Integer = 1
    Private mPaginado As Boolean = False
    ''' <summary>
    ''' Held as Object but read and written only through the LTDataSet-typed property.
    ''' </summary>
    Private mLTDataSource As Object
    ''' <summary>
    ''' Index of the column whose equal values form a group; -1 turns off both group selection and
    ''' the custom cell painting.
    ''' </summary>
    Private mIdCeldaGrupo As Integer = -1
    Private mColorCabecera As Color = Color.SteelBlue
    Private mColorLetraCabecera As Color = Color.White

    Public ReadOnly Property PaginaActual() As Integer
        Get
            PaginaActual = mPaginaActual
        End Get
    End Property

    ''' <summary>
    ''' Setting this only stores the size; it takes effect at the next load, so set it before
    ''' assigning LTDataSource.
    ''' </summary>
    Public Property RegistrosPorPagina() As Integer
        Get
            RegistrosPorPagina = mRegistrosPorPagina
        End Get
        Set(ByVal value As Integer)
            mRegistrosPorPagina = value
        End Set
    End Property

    Public Property RegistroActualPag() As Integer
        Get
            RegistroActualPag = mRegistroActualPag
        End Get
        Set(ByVal value As Integer)
            mRegistroActualPag = value
        End Set
    End Property

    ''' <summary>
    ''' In paged mode the grid keeps only its horizontal bar, because vertical movement goes through
    ''' LTVScrollBar inside PanScroll. CargarDatosGrid branches on this value, so set it before
    ''' LTDataSource.
    ''' </summary>
    Public Property Paginado() As Boolean
        Get
            Paginado = mPaginado
        End Get
        Set(ByVal value As Boolean)
            mPaginado = value
            If value Then
                PanScroll.Visible = True
                LTDataGrid.ScrollBars = ScrollBars.Horizontal
            Else
                PanScroll.Visible = False
                LTDataGrid.ScrollBars = ScrollBars.Both
            End If
        End Set
    End Property

    ''' <summary>
    ''' Assigning a source reloads the grid immediately.
    ''' </summary>
    Public Property LTDataSource() As LTDataSet
        Get
            LTDataSource = mLTDataSource
        End Get
        Set(ByVal value As LTDataSet)
            mLTDataSource = value
            Me.CargarDatosGrid()
        End Set
    End Property

    ''' <summary>
    ''' Returns True on success or when there is nothing to load, and False after showing the
    ''' exception message. The untyped return makes the result an Object.
    ''' </summary>
    Private Function CargarDatosGrid()
        Dim oDatSet As DataSet
        Try

            ' No source or an empty SQL string leaves the current grid contents untouched.
            If LTDataSource Is Nothing OrElse LTDataSource.SQL = "" Then Return True
            ' DataSource is cleared before Rows.Clear because a data-bound DataGridView throws
            ' when its rows are cleared directly.
            LTDataGrid.DataSource = Nothing
            LTDataGrid.Rows.Clear()
            LTDataGrid.Columns.Clear()
            If Paginado Then
                'cargamos el grid con la informaciòn de las 2 primeras páginas, la actual y la siguiente
                LTDataGrid.DataSource = LTDataSource.SelectPagina(0, mRegistrosPorPagina).Tables(0)
                ' The total comes from the source and not from the bound table, which holds only
                ' one page.
                mTotalRegistros = LTDataSource.Count
                mPaginaActual = 1
                ' Ceiling division: 30 records at 15 per page give 2 pages, while 31 give 31 \ 15
                ' + 1 = 3.
                If mTotalRegistros Mod mRegistrosPorPagina = 0 Then
                    mTotalPaginas = mTotalRegistros / mRegistrosPorPagina
                Else
                    mTotalPaginas = (mTotalRegistros \ mRegistrosPorPagina) + 1
                End If

                ' The bar's value runs from 1 to the total. Maximum adds LargeChange - 1 because a
                ' user can only reach Maximum - LargeChange + 1; with 31 records at 15 per page,
                ' Maximum is 45 and the highest reachable value is 31.
                LTVScrollBar.SmallChange = 1
                LTVScrollBar.LargeChange = mRegistrosPorPagina
                LTVScrollBar.Minimum = 1
                LTVScrollBar.Maximum = mTotalRegistros + (mRegistrosPorPagina - 1)
            Else
                'cargamos el grid con la informaciòn total del SQL
                oDatSet = LTDataSource.SelectAll
                mTotalRegistros = oDatSet.Tables(0).Rows.Count
                LTDataGrid.DataSource = oDatSet.Tables(0)
            End If

            LTDataGrid.Focus()

            ' Selects the first record after every load. This only takes effect if the grid
            ' already has a selected row, because of IrARegistro's guards.
            Me.IrARegistro(1)

            Return True
        Catch ex As Exception
            MsgBox(ex.Message)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Converts an absolute record number to its 1-based position in the current page by counting
    ''' up from the page's start. On page 3 at 15 per page the start is 30, so record 33 gives 3. A
    ''' record at or before the page start gives 0, and a record of 0 gives 1.
    ''' </summary>
    Private Function CalculaRegistroActualPag(ByVal p_iRegistro As Integer) As Integer
        Try

            Dim iRegPag As Integer = 0
            Dim iReg As Integer = 0

            iRegPag = (mPaginaActual - 1) * mRegistrosPorPagina
            iReg = 0
            If p_iRegistro <> 0 Then
                While iRegPag < p_iRegistro
                    iRegPag = iRegPag + 1
                    iReg = iReg + 1
                End While
            Else
                iReg = 1
            End If
            Return iReg
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Nothing converts to 0 for the Integer return.
            Return Nothing
        End Try

    End Function

    ''' <summary>
    ''' Page that contains an absolute record, by ceiling division: record 30 at 15 per page is page
    ''' 2, and record 31 is page 3. Record 0 maps to page 1.
    ''' </summary>
    Private Function CalculaPagActual(ByVal p_iRegistro As Integer) As Integer
        Try

            If p_iRegistro <> 0 Then
                If p_iRegistro Mod mRegistrosPorPagina = 0 Then
                    ' Plain division is exact here because the remainder is zero.
                    CalculaPagActual = p_iRegistro / RegistrosPorPagina
                Else
                    CalculaPagActual = (p_iRegistro \ mRegistrosPorPagina) + 1
                End If
            Else
                CalculaPagActual = 1
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Changing the group column re-runs IrARegistro at run time, so the group highlighting matches
    ''' the new column at once. It is skipped in the designer, where there is no data.
    ''' </summary>
    Public Property IdCeldaGrupo() As Integer
        Get
            Return mIdCeldaGrupo
        End Get
        Set(ByVal value As Integer)
            mIdCeldaGrupo = value

            If Me.DesignMode = False Then
                Me.IrARegistro(Me.RegistroActualPag)
            End If

        End Set
    End Property

    ''' <summary>
    ''' Also sets GridColor, which the custom painting uses for its separator lines.
    ''' </summary>
    Public Property ColorCabecera() As Color
        Get
            Return mColorCabecera
        End Get
        Set(ByVal value As Color)
            mColorCabecera = value
            LTDataGrid.GridColor = mColorCabecera
            LTDataGrid.ColumnHeadersDefaultCellStyle.BackColor = mColorCabecera
        End Set
    End Property

    Public Property ColorLetraCabecera() As Color
        Get
            Return mColorLetraCabecera
        End Get
        Set(ByVal value As Color)
            mColorLetraCabecera = value
            LTDataGrid.ColumnHeadersDefaultCellStyle.ForeColor = mColorLetraCabecera
        End Set
    End Property

    ''' <summary>
    ''' Moves to an absolute 1-based record. p_bPulsacion is True when a key or the wheel triggered
    ''' the move, and it controls scrolling in non-paged mode. The method exits silently for a
    ''' record of 0 or less, an empty grid, or a grid with no selected row. That is why the buttons
    ''' and the scroll bar select row 0 before calling it.
    ''' </summary>
    Public Sub IrARegistro(ByVal p_iRegistro As Integer, Optional ByVal p_bPulsacion As Boolean = False)
        Dim iRegSelect As Integer
        Dim iPagSelect As Integer
        Dim iFila As Integer
        Try

            'miramos donde tenemos actualy
            iRegSelect = 0
            ' With p_iRegistro below 1 the method leaves here, so the later branches that test
            ' p_iRegistro = 0 never see that value.
            If p_iRegistro <= 0 Then Exit Sub
            If LTDataGrid.Rows.Count = 0 Then Exit Sub
            If LTDataGrid.SelectedRows.Count <= 0 Then Exit Sub
            ' iRegSelect records where the selection was before the move, and it is used only to
            ' choose the scroll direction. In paged mode it is the absolute RowNumber; otherwise
            ' it is the grid's 0-based Index.
            If Paginado Then
                If LTDataGrid.Columns.Contains("RowNumber") Then
                    iRegSelect = LTDataGrid.SelectedRows(LTDataGrid.SelectedRows.Count - 1).Cells("RowNumber").Value
                End If
            Else
                iRegSelect = LTDataGrid.SelectedRows(LTDataGrid.SelectedRows.Count - 1).Index
            End If

            If Paginado Then
                ' A page is fetched only when the target lies outside the loaded one, and
                ' CambioPagina is raised after the new page is bound.
                iPagSelect = CalculaPagActual(p_iRegistro)
                'Cargamos datagrid con los datos de la página correspondiente al registro seleccionado
                If iPagSelect <> mPaginaActual Then
                    mPaginaActual = iPagSelect
                    If mPaginaActual = 1 Then
                        ' Page 1 is requested from 0 with a full page. Later pages start one past
                        ' the end of the previous page with a full page too: page 3 at 15 per
                        ' page requests SelectPagina(31, 15).
                        LTDataGrid.DataSource = LTDataSource.SelectPagina((mPaginaActual - 1) * mRegistrosPorPagina, mRegistrosPorPagina).Tables(0)
                    Else
                        LTDataGrid.DataSource = LTDataSource.SelectPagina(((mPaginaActual - 1) * mRegistrosPorPagina) + 1, mRegistrosPorPagina).Tables(0)
                    End If
                    RaiseEvent CambioPagina()
                End If

                ' For record 33 on page 3 at 15 per page this gives position 3. Setting the scroll
                ' bar value fires its ValueChanged handler, which re-enters here only when no row
                ' is selected.
                RegistroActualPag = CalculaRegistroActualPag(p_iRegistro)
                LTVScrollBar.Value = p_iRegistro
            Else
                'Nos situamos en el segistro indicado de toda la tabla
                RegistroActualPag = p_iRegistro
                If RegistroActualPag <= mTotalRegistros Then
                    ' Rows.Count - 1 becomes the bound for the forward group scan below, so the
                    ' whole table counts as one page.
                    mRegistrosPorPagina = LTDataGrid.Rows.Count - 1
                    mPaginaActual = 1
                Else
                    RegistroActualPag = p_iRegistro
                    Exit Sub
                End If
            End If


            ' MultiSelect is needed so that every row of a group can be highlighted together.
            ' Every row is deselected first so that no earlier group stays marked.
            LTDataGrid.MultiSelect = True
            'Desseleccionamos registros anteriores 
            For iFila = 0 To LTDataGrid.Rows.Count - 1
                LTDataGrid.Rows(iFila).Selected = False
            Next

            'Nos situamos enla fila marcada como correcta
            If RegistroActualPag = 0 Then
                'Seleccionamos el primer registro
                If p_iRegistro = 0 And LTDataGrid.Rows.Count > 0 Then
                    RegistroActualPag = 1
                ElseIf p_iRegistro = mTotalRegistros And LTDataGrid.Rows.Count > 0 Then
                    RegistroActualPag = 1
                    Me.IrARegistro(mTotalRegistros)
                Else
                    Exit Sub
                End If
            End If


            ' Grid row index is the page position minus one.
            LTDataGrid.Rows(RegistroActualPag - 1).Selected = True

            'Seleccionamos las filas que deban estar seleccionadas del mismo grupo
            If IdCeldaGrupo <> -1 Then
                ' The forward scan runs only when the position is within the page size.
                If RegistroActualPag <= mRegistrosPorPagina Then
                    For iFila = RegistroActualPag - 1 To LTDataGrid.Rows.Count - 1
                        If iFila + 1 <= LTDataGrid.Rows.Count - 1 AndAlso LTDataGrid.Rows(iFila).Cells(IdCeldaGrupo).Value = LTDataGrid.Rows(iFila + 1).Cells(IdCeldaGrupo).Value Then
                            LTDataGrid.Rows(iFila + 1).Selected = True
                        Else
                            Exit For
                        End If
                    Next
                End If

                For iFila = 0 To RegistroActualPag - 1
                    If LTDataGrid.Rows(iFila).Cells(IdCeldaGrupo).Value = LTDataGrid.Rows(RegistroActualPag - 1).Cells(IdCeldaGrupo).Value Then
                        LTDataGrid.Rows(iFila).Selected = True
                    End If
                Next
            End If

            'Nos situamos en la fila marcada
            If Paginado = False Then
                If p_bPulsacion And LTDataGrid.Rows.Count > 1 Then
                    'irARegistro activado por pulsacion de tecla
                    If iRegSelect < p_iRegistro Then
                        'Nos desplazamos hacia abajo
                        If (p_iRegistro - iRegSelect) > LTDataGrid.DisplayedRowCount(False) Then
                            LTDataGrid.FirstDisplayedScrollingRowIndex = p_iRegistro - 1
                        Else
                            LTDataGrid.FirstDisplayedScrollingRowIndex = p_iRegistro - 1
                        End If
                    Else
                        'Nos desplazamos hacia arriba
                        If (iRegSelect - p_iRegistro) > LTDataGrid.DisplayedRowCount(False) Then
                            LTDataGrid.FirstDisplayedScrollingRowIndex = p_iRegistro - 1
                        Else
                            LTDataGrid.FirstDisplayedScrollingRowIndex = p_iRegistro - 1
                        End If
                    End If
                End If
            End If
        Catch Ex As Exception
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Moves to the record after the current one and returns its number. It returns 0 when there is
    ''' no data or no selection. With grouping, the selected row with the highest index is used, so
    ''' the move goes past the whole group; without grouping the first entry of SelectedRows is
    ''' used.
    ''' </summary>
    Public Function Siguiente()
        Dim iRegSiguiente As Integer = 0
        Dim iRF As Integer = 0
        Dim iRFR As Integer = 0
        Dim iFila As Integer

        ' And evaluates both sides, but both are simple reads here.
        If mTotalRegistros > 0 And LTDataGrid.SelectedRows.Count > 0 Then
            'Miramos si las filas seleccionadas tienen más filas seleccionadas con el mismo valor
            If Not Me.IdCeldaGrupo = -1 Then
                For iFila = 0 To LTDataGrid.SelectedRows.Count - 1
                    If LTDataGrid.SelectedRows(iFila).Index > iRF Then
                        iRF = LTDataGrid.SelectedRows(iFila).Index
                        iRFR = iFila
                    End If
                Next
            End If

            iRegSiguiente = 0
            If Paginado Then
                ' Paged mode reads the absolute number from RowNumber. Non-paged mode adds 2 to
                ' the 0-based Index: Index 4 is record 5, so the next record is 6.
                iRegSiguiente = LTDataGrid.SelectedRows(iRFR).Cells("RowNumber").Value + 1
            Else
                iRegSiguiente = LTDataGrid.SelectedRows(iRFR).Index + 2
            End If

            'Nos situamos en el siguiente registro
            If iRegSiguiente <= mTotalRegistros Then
                Me.IrARegistro(iRegSiguiente)
                RaiseEvent EnterRow()
            Else
                If Paginado Then
                    iRegSiguiente = LTDataGrid.SelectedRows(iRFR).Cells("RowNumber").Value
                Else
                    iRegSiguiente = LTDataGrid.SelectedRows(iRFR).Index
                End If
            End If

            Return iRegSiguiente
        Else
            Return 0
        End If


    End Function

    ''' <summary>
    ''' Moves to the previous record and returns its number, or returns 0 when there is no data.
    ''' With grouping, the selected row with the lowest index below the page size is used, so the
    ''' move leaves the group upward.
    ''' </summary>
    Public Function Anterior()
        Dim iRegAnterior As Integer
        Dim iRF As Integer = mRegistrosPorPagina
        Dim iRFR As Integer = 0
        Dim iFila As Integer

        If mTotalRegistros > 0 Then

            'Miramos si las filas seleccionadas tienen más filas seleccionadas con el mismo valor
            If Not Me.IdCeldaGrupo = -1 Then

                For iFila = 0 To LTDataGrid.SelectedRows.Count - 1
                    If iRF > LTDataGrid.SelectedRows(iFila).Index Then
                        iRF = LTDataGrid.SelectedRows(iFila).Index
                        iRFR = iFila
                    End If
                Next
            End If

            iRegAnterior = 0
            If Paginado Then
                iRegAnterior = LTDataGrid.SelectedRows(iRFR).Cells("RowNumber").Value - 1
            Else
                ' A 0-based Index equals the previous record's 1-based number: Index 4 is record
                ' 5, so the previous record is 4. From the first row this gives 0, which
                ' IrARegistro ignores.
                iRegAnterior = LTDataGrid.SelectedRows(iRFR).Index
            End If
            Me.IrARegistro(iRegAnterior)
            RaiseEvent EnterRow()
            Return iRegAnterior
        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Returns 1 after moving, or 0 when there is no data.
    ''' </summary>
    Public Function Primero()
        If mTotalRegistros > 0 Then
            Me.IrARegistro(1)
            RaiseEvent EnterRow()
            Return 1
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Returns the total after moving to the last record, or 0 when there is no data.
    ''' </summary>
    Public Function Ultimo()
        If mTotalRegistros > 0 Then
            Me.IrARegistro(mTotalRegistros)
            RaiseEvent EnterRow()
            Return mTotalRegistros
        Else
            Return 0
        End If
    End Function

    ''' <summary>
    ''' Raised by IrARegistro after a different page has been bound to the grid.
    ''' </summary>
    Public Event CambioPagina()


    ''' <summary>
    ''' Row 0 is selected first so that IrARegistro's no-selection guard passes. The exception from
    ''' an empty grid is ignored.
    ''' </summary>
    Private Sub btnPrincipio_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrincipio.Click
        Try
            LTDataGrid.Rows.Item(0).Selected = True
        Catch ex As Exception

        End Try
        Me.IrARegistro(1)
        RaiseEvent EnterRow()
    End Sub

    ''' <summary>
    ''' Row 0 is selected first, as for the first-record button, so that IrARegistro does not exit
    ''' early before it jumps to the last record.
    ''' </summary>
    Private Sub btnFin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFin.Click
        Try
            LTDataGrid.Rows.Item(0).Selected = True
        Catch ex As Exception
        End Try
        Me.IrARegistro(mTotalRegistros)
        RaiseEvent EnterRow()
    End Sub

    ''' <summary>
    ''' Switches both arrow buttons to their hover images. In paged mode with rows loaded, it also
    ''' shows "Registro n de total" for 500 ms.
    ''' </summary>
    Private Sub LTVScrollBar_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles LTVScrollBar.MouseEnter
        btnFin.BackgroundImage = My.Resources.MouseEnterFlchaAbajo
        btnFin.BackgroundImageLayout = ImageLayout.Stretch
        btnPrincipio.BackgroundImage = My.Resources.MouseEnterFlchaArriba
        btnPrincipio.BackgroundImageLayout = ImageLayout.Stretch
        If mPaginado = True AndAlso Me.LTDataGrid.Rows.Count > 0 Then

            LTToolTipRegistro.Show("Registro " + LTVScrollBar.Value.ToString + " de " + mTotalRegistros.ToString, LTVScrollBar, 500)
        End If
    End Sub

    ''' <summary>
    ''' Restores the idle arrow images and their centred layout.
    ''' </summary>
    Private Sub LTVScrollBar_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles LTVScrollBar.MouseLeave
        btnPrincipio.BackgroundImage = My.Resources.FlechaPagAnt
        btnPrincipio.BackgroundImageLayout = ImageLayout.Center
        btnFin.BackgroundImage = My.Resources.FlechaPagSig
        btnFin.BackgroundImageLayout = ImageLayout.Center

    End Sub

    ''' <summary>
    ''' Navigation happens only on EndScroll, so dragging the thumb fetches a page once on release
    ''' and not for every intermediate value.
    ''' </summary>
    Private Sub LTVScrollBar_Scroll(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles LTVScrollBar.Scroll
        If mPaginado = True And LTDataGrid.Rows.Count > 0 Then
            If e.Type = ScrollEventType.EndScroll Then
                Try
                    If LTDataGrid.SelectedRows.Count = 0 Then
                        LTDataGrid.Rows.Item(0).Selected = True
                        Me.IrARegistro(LTVScrollBar.Value)
                    Else
                        Me.IrARegistro(LTVScrollBar.Value)
                    End If
                Catch ex As Exception
                End Try
                RaiseEvent EnterRow()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The tooltip follows every value change, but the handler navigates only when no row is
    ''' selected. Otherwise it waits for EndScroll in the Scroll handler. Setting the value from
    ''' IrARegistro also raises this event.
    ''' </summary>
    Private Sub LTVScrollBar_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LTVScrollBar.ValueChanged
        If mPaginado = True AndAlso Me.LTDataGrid.Rows.Count > 0 Then

            LTToolTipRegistro.Show("Registro " + LTVScrollBar.Value.ToString + " de " + mTotalRegistros.ToString, LTVScrollBar, 500)
            Try
                If LTDataGrid.SelectedRows.Count = 0 Then
                    LTDataGrid.Rows.Item(0).Selected = True
                    Me.IrARegistro(LTVScrollBar.Value)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    '''  Control del comportamiento del scroll del datagrid. Pasar de página, inhabilitar flechas llegado el primero o el útimo registro
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LTDataGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles LTDataGrid.KeyDown
        Dim iRF As Integer
        Dim iRFR As Integer
        Dim iRegSiguiente As Integer
        Dim iRegSig As Integer
        Dim iRFR2 As Integer
        Dim iRF2 As Integer
        Dim iFila As Integer

        Try

            ' Up starts from the topmost selected row. The search begins at the page size, so only
            ' indexes below it count. Paged mode targets RowNumber - 1; non-paged mode passes the
            ' Index, which is already the previous record's number.
            If e.KeyCode = Keys.Up Then
                iRF = mRegistrosPorPagina
                iRFR = 0

                'Miramos si las filas seleccionadas tienen más filas seleccionadas con el mismo valor
                If Not Me.IdCeldaGrupo = -1 Then
                    For iFila = 0 To LTDataGrid.SelectedRows.Count - 1
                        If iRF > LTDataGrid.SelectedRows(iFila).Index Then
                            iRF = LTDataGrid.SelectedRows(iFila).Index
                            iRFR = iFila
                        End If
                    Next
                End If
                If Paginado Then
                    Me.IrARegistro(LTDataGrid.SelectedRows.Item(iRFR).Cells("RowNumber").Value - 1, True)
                Else
                    Me.IrARegistro(LTDataGrid.SelectedRows.Item(iRFR).Index, True)
                End If

                RaiseEvent EnterRow()
                ' Marking the key handled stops the grid from also moving its current cell.
                e.Handled = True
                Exit Sub
            End If

            ' Down starts from the bottommost selected row and computes the next record the same
            ' way Siguiente does. At the last record it does not move, but EnterRow is still
            ' raised.
            If e.KeyCode = Keys.Down Then
                iRegSiguiente = 1
                iRF2 = 0
                iRFR2 = 0

                'Miramos si las filas seleccionadas tienen más filas seleccionadas con el mismo valor
                If Not Me.IdCeldaGrupo = -1 Then
                    For iFila = 0 To LTDataGrid.SelectedRows.Count - 1
                        If LTDataGrid.SelectedRows(iFila).Index > iRF2 Then
                            iRF2 = LTDataGrid.SelectedRows(iFila).Index
                            iRFR2 = iFila
                        End If
                    Next
                End If
                iRegSig = 0
                If Paginado Then
                    iRegSig = LTDataGrid.SelectedRows(iRFR2).Cells("RowNumber").Value + 1
                Else
                    iRegSig = LTDataGrid.SelectedRows(iRFR2).Index + 2
                End If
                If iRegSig <= mTotalRegistros Then
                    Me.IrARegistro(iRegSig, True)
                End If
                RaiseEvent EnterRow()
                e.Handled = True
                Exit Sub
            End If

            ' PageUp moves back one page only in paged mode, only when the selected row is first
            ' on its page, and only if that page is not page 1. Record 31 on page 3 at 15 per page
            ' is position 1, so it jumps to record 16 on page 2. In other cases the key is left
            ' unhandled for the grid.
            If e.KeyCode = Keys.PageUp Then
                If Paginado Then
                    If CalculaRegistroActualPag(LTDataGrid.SelectedRows.Item(0).Cells("RowNumber").Value) = 1 Then
                        If mPaginaActual <> 1 Then
                            Me.IrARegistro(LTDataGrid.SelectedRows.Item(0).Cells("RowNumber").Value - mRegistrosPorPagina, True)
                            e.Handled = True
                        End If
                    End If
                End If
                RaiseEvent EnterRow()
            ElseIf e.KeyCode = Keys.PageDown Then
                ' PageDown goes to the last record when adding a page would reach or pass the
                ' total, and otherwise jumps ahead one page. With 31 records at 15 per page,
                ' record 10 goes to 25, and record 20 goes to 31.
                If Paginado Then
                    If LTDataGrid.SelectedRows.Item(0).Cells("RowNumber").Value + mRegistrosPorPagina >= mTotalRegistros Then
                        Me.IrARegistro(mTotalRegistros)
                        RaiseEvent EnterRow()
                        e.Handled = True
                    Else
                        Me.IrARegistro(LTDataGrid.SelectedRows.Item(0).Cells("RowNumber").Value + mRegistrosPorPagina, True)
                        e.Handled = True
                    End If
                End If
                RaiseEvent EnterRow()
            ElseIf e.KeyCode = Keys.Enter Then
                e.Handled = True
                SendKeys.Send("")
            ElseIf e.KeyCode = Keys.Control Then
                e.Handled = True
                SendKeys.Send("")
            ElseIf e.KeyCode = Keys.Tab Then
                e.Handled = True
                SendKeys.Send("")
                LTVScrollBar.Focus()
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' The hover images for each button swap with the idle ones in the leave handlers below, using
    ''' stretched layout on enter and centred layout on leave.
    ''' </summary>
    Private Sub BtnFin_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFin.MouseEnter
        btnFin.BackgroundImage = My.Resources.MouseOverFlechaAbajo
        btnFin.BackgroundImageLayout = ImageLayout.Stretch
    End Sub

    Private Sub BtnPrincipio_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrincipio.MouseEnter
        btnPrincipio.BackgroundImage = My.Resources.MouseOverFlechaArriba
        btnPrincipio.BackgroundImageLayout = ImageLayout.Stretch
    End Sub

    Private Sub BtnFin_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFin.MouseLeave
        btnFin.BackgroundImage = My.Resources.FlechaPagSig
        btnFin.BackgroundImageLayout = ImageLayout.Center
    End Sub

    Private Sub BtnPrincipio_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrincipio.MouseLeave
        btnPrincipio.BackgroundImage = My.Resources.FlechaPagAnt
        btnPrincipio.BackgroundImageLayout = ImageLayout.Center
    End Sub

    ''' <summary>
    ''' Control del color de línea de la cabecera de los grupos
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub DataGridView1_CellPainting(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellPaintingEventArgs) Handles LTDataGrid.CellPainting
        Try
            If Not e.RowIndex = -1 AndAlso Not Me.IdCeldaGrupo = -1 Then
                Using gridBrush As Brush = New SolidBrush(LTDataGrid.GridColor), backBrush As Brush = New SolidBrush(e.CellStyle.BackColor), linepen As Pen = New Pen(gridBrush)
                    Dim foreBrush As Brush = Brushes.Black
                    If LTDataGrid.Rows(e.RowIndex).Selected Then
                        e.Graphics.FillRectangle(New SolidBrush(LTDataGrid.DefaultCellStyle.SelectionBackColor), e.CellBounds)
                        foreBrush = SystemBrushes.FromSystemColor(LTDataGrid.DefaultCellStyle.SelectionForeColor)
                    Else
                        e.Graphics.FillRectangle(backBrush, e.CellBounds)
                        If Not LTDataGrid.DefaultCellStyle.SelectionForeColor.IsSystemColor Then
                            foreBrush = SystemBrushes.FromSystemColor(LTDataGrid.DefaultCellStyle.ForeColor)
                        End If
                    End If
                    ' The last-row test comes first so that the lookup of the next row never
                    ' indexes past the end.
                    If e.RowIndex = LTDataGrid.Rows.Count - 1 OrElse LTDataGrid.Rows(e.RowIndex + 1).Cells(Me.IdCeldaGrupo).Value.ToString <> LTDataGrid.Rows(e.RowIndex).Cells(Me.IdCeldaGrupo).Value.ToString Then
                        e.Graphics.DrawLine(linepen, e.CellBounds.Left, e.CellBounds.Bottom - 1, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)
                    End If
                    e.Graphics.DrawLine(linepen, e.CellBounds.Right - 1, e.CellBounds.Top, e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)

                    If Not e.Value Is Nothing AndAlso Not e.Value.ToString = "" Then
                        If e.RowIndex > 0 AndAlso LTDataGrid.Rows(e.RowIndex - 1).Cells(Me.IdCeldaGrupo).Value.ToString = LTDataGrid.Rows(e.RowIndex).Cells(Me.IdCeldaGrupo).Value.ToString Then
                            If LTDataGrid.Rows(e.RowIndex - 1).Cells(e.ColumnIndex).Value.ToString <> LTDataGrid.Rows(e.RowIndex).Cells(e.ColumnIndex).Value.ToString Then
                                ' Text is inset 2 pixels from the left and 5 from the top, and the
                                ' height shrinks by 8.
                                e.Graphics.DrawString(CType(e.Value, String), e.CellStyle.Font, foreBrush, New RectangleF(e.CellBounds.X + 2, e.CellBounds.Y + 5, e.CellBounds.Width, e.CellBounds.Height - 8))
                            Else
                                e.Graphics.DrawString("", e.CellStyle.Font, foreBrush, e.CellBounds.X + 2, e.CellBounds.Y + 5, StringFormat.GenericDefault)
                            End If
                        Else
                            e.Graphics.DrawString(CType(e.Value, String), e.CellStyle.Font, foreBrush, New RectangleF(e.CellBounds.X + 2, e.CellBounds.Y + 5, e.CellBounds.Width, e.CellBounds.Height - 8))
                        End If
                    End If
                    ' Handled suppresses the grid's default painting of this cell. The event is
                    ' still forwarded, whether or not this handler painted the cell.
                    e.Handled = True
                End Using
            End If
            RaiseEvent DataGridCellPainting(sender, e)
        Catch ex As Exception
        End Try
    End Sub

    Public Event DataGridCellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    ''' <summary>
    ''' Control del click sobre una celda del datagrid
    ''' </summary>
    Private Sub LTDataGrid_CellClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LTDataGrid.CellClick
        If e.RowIndex >= 0 Then
            If Paginado AndAlso LTDataGrid.Columns.Contains("RowNumber") Then
                Me.IrARegistro(LTDataGrid.Rows(e.RowIndex).Cells("RowNumber").Value)
            ElseIf Not Paginado Then
                Me.IrARegistro(e.RowIndex + 1)
            End If

        End If
        RaiseEvent EnterRow()
        RaiseEvent DataGridCellClick(sender, e)
    End Sub

    Public Event DataGridCellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    ''' <summary>
    ''' Navigates the same way as a single click before forwarding the double click.
    ''' </summary>
    Private Sub LTDataGrid_CellDoubleClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LTDataGrid.CellDoubleClick
        If e.RowIndex >= 0 Then
            If Paginado AndAlso LTDataGrid.Columns.Contains("RowNumber") Then
                Me.IrARegistro(LTDataGrid.Rows(e.RowIndex).Cells("RowNumber").Value)
            ElseIf Not Paginado Then
                Me.IrARegistro(e.RowIndex + 1)
            End If

        End If

        RaiseEvent EnterRow()
        RaiseEvent DataGridCellDoubleClick(sender, e)
    End Sub

    Public Event DataGridCellPainting(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellPaintingEventArgs)

    Public Event DataGridCellFormating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)
    ''' <summary>
    ''' This and the following handlers re-raise grid events unchanged so that the host can react
    ''' without reaching into LTDataGrid.
    ''' </summary>
    Private Sub LTDataGrid_CellFormating(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles LTDataGrid.CellFormatting
        RaiseEvent DataGridCellFormating(sender, e)
    End Sub

    Public Event DataGridCellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
    Private Sub LTDataGrid_CellMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles LTDataGrid.CellMouseUp
        RaiseEvent DataGridCellMouseUp(sender, e)
    End Sub

    Public Event DataGridCellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
    Private Sub LTDataGrid_CellMouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles LTDataGrid.CellMouseMove
        RaiseEvent DataGridCellMouseMove(sender, e)
    End Sub

    Public Event DataGridColumnWidthChanged(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewColumnEventArgs)
    Private Sub LTDataGrid_ColumnWidthChanged(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewColumnEventArgs) Handles LTDataGrid.ColumnWidthChanged
        RaiseEvent DataGridColumnWidthChanged(sender, e)
    End Sub

    Public Event DataGridColumnDisplayIndexChanged(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewColumnEventArgs)
    Private Sub LTDataGrid_ColumnDisplayIndexChanged(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewColumnEventArgs) Handles LTDataGrid.ColumnDisplayIndexChanged
        RaiseEvent DataGridColumnDisplayIndexChanged(sender, e)
    End Sub

    Public Event DataGridKeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)
    Private Sub LTDataGrid_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles LTDataGrid.KeyPress
        RaiseEvent DataGridKeyPress(sender, e)
    End Sub

    Public Event DataGridCellMouseEnter(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellEventArgs)
    Private Sub LTDataGrid_CellMouseEnter(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellEventArgs) Handles LTDataGrid.CellMouseEnter
        RaiseEvent DataGridCellMouseEnter(sender, e)
    End Sub

    Public Event DataGridCellMouseLeave(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellEventArgs)
    Private Sub LTDataGrid_CellMouseLeave(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellEventArgs) Handles LTDataGrid.CellMouseLeave
        RaiseEvent DataGridCellMouseLeave(sender, e)
    End Sub

    Public Event DataGridCellLeave(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellEventArgs)
    Private Sub LTDataGrid_CellLeave(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellEventArgs) Handles LTDataGrid.CellLeave
        RaiseEvent DataGridCellLeave(sender, e)
    End Sub

    Public Event DataGridRowLeave(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellEventArgs)
    Private Sub LTDataGrid_RowLeave(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellEventArgs) Handles LTDataGrid.RowLeave
        RaiseEvent DataGridRowLeave(sender, e)
    End Sub

    Public Event DataGridRowValidating(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellCancelEventArgs)
    Private Sub LTDataGrid_RowValidating(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellCancelEventArgs) Handles LTDataGrid.RowValidating
        RaiseEvent DataGridRowValidating(sender, e)

    End Sub

    Public Event DataGridViewMouseDown(ByVal sender As Object, ByVal e As Windows.Forms.MouseEventArgs)
    ''' <summary>
    ''' Forwards mouse-down on the control itself and not on the inner grid.
    ''' </summary>
    Private Sub LTDataGridView_MouseDown(ByVal sender As Object, ByVal e As Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        RaiseEvent DataGridViewMouseDown(sender, e)
    End Sub


    Public Event DataGridPreviewKeyDown(ByVal sender As Object, ByVal e As Windows.Forms.PreviewKeyDownEventArgs)
    Private Sub LTDataGrid_PreviewKeyDown(ByVal sender As Object, ByVal e As Windows.Forms.PreviewKeyDownEventArgs) Handles LTDataGrid.PreviewKeyDown
        RaiseEvent DataGridPreviewKeyDown(sender, e)

    End Sub

    Public Event DataGridCellEnter(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellEventArgs)
    Private Sub LTDataGrid_CellEnter(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellEventArgs) Handles LTDataGrid.CellEnter
        RaiseEvent DataGridCellEnter(sender, e)

    End Sub

    Public Event DataGridCellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
    ''' <summary>
    ''' Navigates like CellClick but does not raise EnterRow.
    ''' </summary>
    Private Sub LTDataGrid_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LTDataGrid.CellContentClick
        If e.RowIndex >= 0 Then
            If Paginado AndAlso LTDataGrid.Columns.Contains("RowNumber") Then
                Me.IrARegistro(LTDataGrid.Rows(e.RowIndex).Cells("RowNumber").Value)
            ElseIf Not Paginado Then
                Me.IrARegistro(e.RowIndex + 1)
            End If

        End If

        RaiseEvent DataGridCellContentClick(sender, e)
    End Sub

    ''' <summary>
    ''' Only navigates; it raises no event.
    ''' </summary>
    Private Sub LTDataGrid_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles LTDataGrid.CellMouseClick
        If e.RowIndex >= 0 Then
            If Paginado AndAlso LTDataGrid.Columns.Contains("RowNumber") Then
                Me.IrARegistro(LTDataGrid.Rows(e.RowIndex).Cells("RowNumber").Value)
            ElseIf Not Paginado Then
                Me.IrARegistro(e.RowIndex + 1)
            End If

        End If
    End Sub

    ''' <summary>
    '''  Control del enter sobre una fila
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub LTDataGrid_RowEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles LTDataGrid.RowEnter
        Try

            If e.RowIndex > 0 Then

                If LTDataGrid.SelectedRows.Count = 0 Then
                    Exit Sub
                End If
                If Paginado AndAlso LTDataGrid.Columns.Contains("RowNumber") Then
                    Me.RegistroActualPag = CalculaRegistroActualPag(LTDataGrid.Rows(e.RowIndex).Cells("RowNumber").Value)
                    Me.IrARegistro(LTDataGrid.Rows(e.RowIndex).Cells("RowNumber").Value)
                    LTVScrollBar.Value = LTDataGrid.Rows(e.RowIndex).Cells("RowNumber").Value
                ElseIf Not Paginado Then
                    RegistroActualPag = LTDataGrid.SelectedRows(0).Index + 1
                    Me.IrARegistro(RegistroActualPag)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Public Event DatagridCellMouseDown(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellMouseEventArgs)

    ''' <summary>
    ''' Navigates on mouse down, so the selection and group highlighting change before click events
    ''' arrive.
    ''' </summary>
    Private Sub LTDataGrid_CellMouseDown(ByVal sender As Object, ByVal e As Windows.Forms.DataGridViewCellMouseEventArgs) Handles LTDataGrid.CellMouseDown
        If e.RowIndex >= 0 Then
            If Paginado AndAlso LTDataGrid.Columns.Contains("RowNumber") Then
                Me.IrARegistro(LTDataGrid.Rows(e.RowIndex).Cells("RowNumber").Value)
            ElseIf Not Paginado Then
                Me.IrARegistro(e.RowIndex + 1)
            End If
        End If
        RaiseEvent DatagridCellMouseDown(sender, e)
    End Sub

    ''' <summary>
    ''' The wheel acts only in paged mode with rows loaded. Scrolling up behaves like the Up key and
    ''' scrolling down like the Down key, each passing p_bPulsacion as True and raising EnterRow.
    ''' </summary>
    Private Sub LTDataGridView_MouseWheel(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Dim iRF As Integer
        Dim iRFR As Integer
        Dim iRegSiguiente As Integer
        Dim iRegSig As Integer
        Dim iRFR2 As Integer
        Dim iRF2 As Integer
        Dim iFila As Integer

        Try
            If Paginado() And LTDataGrid.Rows.Count > 0 Then
                'Lo giramos hacia arriba
                If e.Delta > 0 Then
                    iRF = mRegistrosPorPagina
                    iRFR = 0

                    'Miramos si las filas seleccionadas tienen más filas seleccionadas con el mismo valor
                    If Not Me.IdCeldaGrupo = -1 Then
                        For iFila = 0 To LTDataGrid.SelectedRows.Count - 1
                            If iRF > LTDataGrid.SelectedRows(iFila).Index Then
                                iRF = LTDataGrid.SelectedRows(iFila).Index
                                iRFR = iFila
                            End If
                        Next
                    End If
                    If Paginado Then
                        Me.IrARegistro(LTDataGrid.SelectedRows.Item(iRFR).Cells("RowNumber").Value - 1, True)
                    Else
                        Me.IrARegistro(LTDataGrid.SelectedRows.Item(iRFR).Index, True)
                    End If

                    RaiseEvent EnterRow()
                Else
                    'En otro caso lo giramos hacia abajo
                    iRegSiguiente = 1
                    iRF2 = 0
                    iRFR2 = 0

                    'Miramos si las filas seleccionadas tienen más filas seleccionadas con el mismo valor
                    If Not Me.IdCeldaGrupo = -1 Then
                        For iFila = 0 To LTDataGrid.SelectedRows.Count - 1
                            If LTDataGrid.SelectedRows(iFila).Index > iRF2 Then
                                iRF2 = LTDataGrid.SelectedRows(iFila).Index
                                iRFR2 = iFila
                            End If
                        Next
                    End If
                    iRegSig = 0
                    If Paginado Then
                        iRegSig = LTDataGrid.SelectedRows(iRFR2).Cells("RowNumber").Value + 1
                    Else
                        iRegSig = LTDataGrid.SelectedRows(iRFR2).Index + 2
                    End If
                    ' At the last record the wheel does not move, but EnterRow is still raised.
                    If iRegSig <= mTotalRegistros Then
                        Me.IrARegistro(iRegSig, True)
                    End If
                    RaiseEvent EnterRow()
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Raised after navigation by the public Primero/Siguiente/Anterior/Ultimo methods, the
    ''' buttons, the keys, the wheel, the scroll bar and clicks. IrARegistro itself does not raise
    ''' it.
    ''' </summary>
    Public Event EnterRow()
End Class
