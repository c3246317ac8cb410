Imports LanbeDor
Imports Xunit

''' <summary>
''' These tests show each control on a frmHost and check either what it raises or what it paints, by
''' counting exact pixel colours.
''' </summary>
Public Class ControlesTests

    ''' <summary>
    ''' The bitmap has the control's own size, and the caller must dispose it.
    ''' </summary>
    Private Shared Function Pinta(c As Control) As Bitmap
        Dim bmp As New Bitmap(c.Width, c.Height)
        c.DrawToBitmap(bmp, New Rectangle(Point.Empty, c.Size))
        Return bmp
    End Function

    ''' <summary>
    ''' This counts exact ARGB matches inside r, with Right and Bottom excluded. A 200×1 row
    ''' therefore gives between 0 and 200.
    ''' </summary>
    Private Shared Function Cuenta(bmp As Bitmap, r As Rectangle, Color As Color) As Integer
        Dim n As Integer
        For x = r.Left To r.Right - 1
            For y = r.Top To r.Bottom - 1
                If bmp.GetPixel(x, y).ToArgb() = Color.ToArgb() Then n += 1
            Next
        Next
        Return n
    End Function

    <Fact>
    Public Sub TitleBarAvisaDeCerrarYMinimizarYArrastraSuFormulario()
        Using f As New frmHost()
            ' The close and minimise buttons are told apart only by their texts, "X" and "_".
            Dim Botones = f.LtTitleBar1.Controls.OfType(Of Button)()
            Botones.Single(Function(b) b.Text = "X").PerformClick()
            Botones.Single(Function(b) b.Text = "_").PerformClick()
            Assert.Equal({"btnCerrar", "btnMinimizar"}, f.Eventos)
            Llama(f.LtTitleBar1, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 5, 0))
            Llama(f.LtTitleBar1, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 40, 25, 0))
            ' The press at (10,5) and the move to (40,25) give a shift of (30,20). Added to the
            ' form's (100,100), that makes (130,120).
            Assert.Equal(New Point(130, 120), f.Location)
        End Using
    End Sub

    <Fact>
    Public Sub ComboSeLlenaSeleccionaYDibujaLaImagenDeCadaElemento()
        Dim il As New ImageList With {.ImageSize = New Size(16, 16)}
        Dim Rojo As New Bitmap(16, 16)
        Using g = Graphics.FromImage(Rojo)
            g.Clear(Color.Red)
        End Using
        il.Images.Add(Rojo)
        ' OwnerDrawFixed is what makes the combo paint through OnDrawItem, which the test calls
        ' directly.
        Dim cb As New LTComboBox With {.DrawMode = DrawMode.OwnerDrawFixed, .ImgCombo = il}
        cb.Items.AddRange({"uno", "dos"})
        Using f As New frmHost(cb), bmp As New Bitmap(100, 16), g = Graphics.FromImage(bmp)
            cb.SelectedIndex = 1
            Assert.Equal("dos", cb.SelectedItem)
            ' Item 0 has image 0; item 1 has none and draws its text only.
            For i = 0 To 1
                ' Both items draw into the same 100×16 bitmap without clearing it, and (8,8) is
                ' the centre of the 16×16 image area.
                Llama(cb, "OnDrawItem", New DrawItemEventArgs(g, cb.Font, New Rectangle(0, 0, 100, 16), i, DrawItemState.None))
                ' Item 1 leaves (8,8) not red even after item 0 painted it, so item 1's drawing
                ' covers that area.
                Assert.Equal(i = 0, bmp.GetPixel(8, 8).ToArgb() = Color.Red.ToArgb())
            Next
        End Using
    End Sub

    <Fact>
    Public Sub TabParpadeaConElColorDeTextoDeLaPestañaNoSeleccionada()
        Dim tab As New LTTabControl(Nothing) With {.Size = New Size(300, 100), .ColorPestañaDisabled = Color.Silver}
        tab.TabPages.Add("Inicio")
        tab.TabPages.Add("Documentos pendientes")
        Using f As New frmHost(tab), bmp As New Bitmap(300, 100), g = Graphics.FromImage(bmp)
            ' Tab 1 is the unselected tab, because adding pages leaves tab 0 selected.
            Dim r = tab.GetTabRect(1)
            ' As frmMain's timer does: the colour toggles and the tab is drawn again.
            For Each c In {Color.White, Color.Black}
                tab.ColorTextoPestañaDisabled = c
                Llama(tab, "OnDrawItem", New DrawItemEventArgs(g, tab.Font, r, 1, DrawItemState.None))
                Assert.True(Cuenta(bmp, r, c) > 0)
                ' Silver must fill more than half of the rectangle, for example over 1200 pixels
                ' of a 120×20 tab, so the text colour only marks the letters.
                Assert.True(Cuenta(bmp, r, Color.Silver) > r.Width * r.Height / 2)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub ProgressBarLlenaSuParteDelAncho()
        Dim pb As New LTProgressBar With {.Size = New Size(200, 10), .ColorFondo = Color.LightGray}
        Using f As New frmHost(pb)
            For Each p In {0, 50, 100}
                pb.Progreso = p
                Using bmp = Pinta(pb)
                    ' Row 5 is the middle of the 10-pixel height. At 200 pixels wide, progress p
                    ' fills p*2 pixels: 0, 100 and 200.
                    Assert.Equal(p * 2, Cuenta(bmp, New Rectangle(0, 5, 200, 1), pb.ForeColor))
                End Using
            Next
        End Using
    End Sub

    <Fact>
    Public Sub GridPaginadoSeleccionaPorGruposYSeMuevePorRegistros()
        ' LTDataSet pages with SQL Server's ROW_NUMBER over OLE DB, which does not run here: its own SQL
        ' check still runs, and page 1 is bound as SelectPagina returns it (RowNumber first).
        Dim g As New LTDataGridView With {.Paginado = True, .IdCeldaGrupo = 1}
        Using f As New frmHost(g)
            Dim Mensaje As String = ""
            ' The dialog's text is read through reflection from its private field "msgbox_text"
            ' before it is answered.
            ConDialogos(Sub() g.LTDataSource = New TorlaRia.LTDataSet("Provider=SQLOLEDB", "select * from clientes"),
                        Sub(d)
                            Mensaje = d.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(d)
                            d.DialogResult = DialogResult.OK
                        End Sub)
            ' The query has no ORDER BY, and the SQL check reports that.
            Assert.Contains("ORDER BY", Mensaje)
            Dim t As New DataTable
            t.Columns.Add("RowNumber", GetType(Integer))
            t.Columns.Add("Grupo")
            For Each r In {"A", "A", "B", "C"}
                ' RowNumber runs from 1 to 4 over the groups A, A, B and C, with Grupo in cell 1
                ' as IdCeldaGrupo says.
                t.Rows.Add(t.Rows.Count + 1, r)
            Next
            g.LTDataGrid.DataSource = t
            g.mTotalRegistros = 4
            g.LTDataGrid.Rows(0).Selected = True
            Dim Filas = Function() g.LTDataGrid.SelectedRows.Cast(Of DataGridViewRow).Select(Function(x) x.Index).OrderBy(Function(x) x).ToArray()
            g.IrARegistro(1)
            ' Going to record 1 selects its whole group, A, which is rows 0 and 1.
            Assert.Equal({0, 1}, Filas())
            ' Next skips the rest of group A and returns record 3, which is group B alone on row
            ' 2.
            Assert.Equal(3, g.Siguiente())
            Assert.Equal({2}, Filas())
            Assert.Equal(4, g.Ultimo())
            ' Ultimo returns record 4. From there, Anterior returns 3 and again selects only row
            ' 2.
            Assert.Equal(3, g.Anterior())
            Assert.Equal({2}, Filas())
            ' All four records fit on page 1, so moving between them never changes the page.
            Assert.Equal(1, g.PaginaActual)
        End Using
    End Sub
End Class
