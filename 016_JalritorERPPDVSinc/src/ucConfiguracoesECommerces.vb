' A user control that keeps an in-memory list of e-commerce integration settings and lets the user
' add, edit and delete entries through text boxes, two combo boxes and a grid. The add button
' calls AdicionarECommerce, which validates the fields, builds an entry and either appends it or
' replaces the one being edited. After every change, CarregaGridECommerces rebinds the grid from
' the list. IndexConfiguracaoECommerce holds the shared edit state: -1 means add mode, a click on
' a row's edit column sets it to that row, and a successful save resets it.
Imports Jalritor.Util
Imports Jalritor.ERP.PDVSinc.Entidades

Public Class ucConfiguracoesECommerces
    ''' <summary>
    ''' Created on first read of Instance and reused afterwards, so the list and edit state live as
    ''' long as this one control does.
    ''' </summary>
    Public Shared _intance As ucConfiguracoesECommerces
    Public Shared ReadOnly Property Instance() As ucConfiguracoesECommerces
        Get
            If _intance Is Nothing Then
                _intance = New ucConfiguracoesECommerces
            End If
            Return _intance
        End Get
    End Property
    ''' <summary>
    ''' Grid rows are matched to list positions by index, which both editing and deletion rely on.
    ''' </summary>
    Public ConfiguracoesECommerce As New List(Of ConfiguracaoECommerce)

    Dim mensagem As String
    ''' <summary>
    ''' -1 means no row is being edited.
    ''' </summary>
    Dim _IndexConfiguracaoECommerce As Integer = -1
    Public Property IndexConfiguracaoECommerce() As Integer
        Get
            Return _IndexConfiguracaoECommerce
        End Get
        Set(ByVal value As Integer)
            _IndexConfiguracaoECommerce = value
        End Set
    End Property
    Private Sub btnAddECommerce_Click(sender As Object, e As EventArgs) Handles btnAddECommerce.Click
        mensagem = AdicionarECommerce()
        ' InStr returns the match position, so any message containing "Erro" in any letter case
        ' counts as a failure, while the empty success string gives 0 and clears the fields.
        If InStr(mensagem, "Erro", CompareMethod.Text) Then
            MessageBox.Show(mensagem, "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            txtCodECommerce.Text = String.Empty
            txtStatusPedidoIntegrar.Text = String.Empty
            ' Changing the order combo can fire its handler and fill the days box with "15", so
            ' the days box is cleared afterwards.
            cmbIntegrarPedido.SelectedValue = 1
            cmbIntegrarProduto.SelectedValue = 1
            txtDiasSincronizacaoPedidos.Text = String.Empty
        End If
    End Sub
    Private Sub dgwECommerces_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgwECommerces.CellClick
        ' The second-to-last column is the "Editar" image column, and RowIndex -1 is the header.
        If e.ColumnIndex = dgwECommerces.ColumnCount - 2 Then
            If e.RowIndex >= 0 Then
                txtCodECommerce.Text = dgwECommerces.Rows(e.RowIndex).Cells("Cod").Value
                txtStatusPedidoIntegrar.Text = dgwECommerces.Rows(e.RowIndex).Cells("StatusPedidoIntegrar").Value
                ' Setting this combo fires its handler, which overwrites the days box, so the
                ' stored days value is written only after it.
                cmbIntegrarPedido.SelectedValue = ConversorHelper.Int(dgwECommerces.Rows(e.RowIndex).Cells("IntegrarPedidos").Value)
                txtDiasSincronizacaoPedidos.Text = dgwECommerces.Rows(e.RowIndex).Cells("DiasSincronizacaoPedidos").Value
                cmbIntegrarProduto.SelectedValue = ConversorHelper.Int(dgwECommerces.Rows(e.RowIndex).Cells("IntegrarProdutos").Value)
                IndexConfiguracaoECommerce = e.RowIndex
            End If
        End If
        ' The last column is the "Del" image column.
        If e.ColumnIndex = dgwECommerces.ColumnCount - 1 Then
            If e.RowIndex >= 0 Then
                If IndexConfiguracaoECommerce > -1 Then
                    MessageBox.Show("Não é possível realizar exclusões quando estiver editando um registro!", "Atenção!", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If MessageBox.Show("Deseja excluir a configuração de e-commerce?", "Atenção:", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    ' Removes by row index, which matches the list position because the grid is
                    ' bound to a copy of the list in the same order.
                    ConfiguracoesECommerce.RemoveAt(e.RowIndex)
                    CarregaGridECommerces()
                End If
            End If
        End If
    End Sub
    Private Function AdicionarECommerce() As String
        ' Disabled while saving, and every return path re-enables it.
        Me.Enabled = False

        ' A code that converts to 0 is rejected.
        If ConversorHelper.Int(txtCodECommerce.Text) = 0 Then
            txtCodECommerce.Select()
            Me.Enabled = True
            Return "Erro: Código do e-commerce não informado! Verifique."
        End If

        ' At least one of the two integration flags must be true.
        If Not ConversorHelper.Bool(cmbIntegrarPedido.SelectedValue) AndAlso Not ConversorHelper.Bool(cmbIntegrarProduto.SelectedValue) Then
            cmbIntegrarProduto.Select()
            Me.Enabled = True
            Return "Erro: E-Commerce precisa integrar pedidos e/ou produtos! Verifique."
        End If

        Dim ConfiguracaoECommerce As New ConfiguracaoECommerce()

        ConfiguracaoECommerce.Cod = ConversorHelper.Int(txtCodECommerce.Text)
        ConfiguracaoECommerce.StatusPedidoIntegrar = txtStatusPedidoIntegrar.Text
        ConfiguracaoECommerce.IntegrarPedidos = ConversorHelper.Bool(cmbIntegrarPedido.SelectedValue)
        ConfiguracaoECommerce.DiasSincronizacaoPedidos = ConversorHelper.Int(txtDiasSincronizacaoPedidos.Text)
        ConfiguracaoECommerce.IntegrarProdutos = ConversorHelper.Bool(cmbIntegrarProduto.SelectedValue)
        ' A code already used by another entry is rejected, when adding (the index is -1) or
        ' editing. When editing, the entry at the selected index is replaced.
        If ConfiguracoesECommerce.Where(Function(x, i) i <> IndexConfiguracaoECommerce AndAlso x.Cod = ConfiguracaoECommerce.Cod).Any() Then
            Me.Enabled = True
            Return $"Erro: Configuração já adicionada para o e-commerce [{ConversorHelper.Int(txtCodECommerce.Text)}]! Verifique."
        End If
        ' The entry is replaced in place, so the row keeps its position. For example, editing row
        ' 2 while keeping Cod 5 passes the check above, because index 2 is skipped.
        If IndexConfiguracaoECommerce > -1 Then
            ConfiguracoesECommerce(IndexConfiguracaoECommerce) = ConfiguracaoECommerce
        Else
            ConfiguracoesECommerce.Add(ConfiguracaoECommerce)
        End If

        CarregaGridECommerces()
        Me.Enabled = True
        ' Back to add mode only after a successful save; error returns leave the edit index
        ' unchanged.
        IndexConfiguracaoECommerce = -1

        Return String.Empty
    End Function
    Public Sub CarregaGridECommerces()
        If ConfiguracoesECommerce.Count > 0 Then
            ' A List raises no change notifications, so the grid gets a fresh copy and is rebound
            ' after each change.
            dgwECommerces.DataSource = ConfiguracoesECommerce.ToList()
            dgwECommerces.DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopLeft
            dgwECommerces.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells

            dgwECommerces.Columns("Cod").HeaderText = "E-Commerce"
            dgwECommerces.Columns("Cod").Width = 80
            dgwECommerces.Columns("StatusPedidoIntegrar").HeaderText = "Status"
            dgwECommerces.Columns("StatusPedidoIntegrar").Width = 243
            dgwECommerces.Columns("IntegrarPedidos").HeaderText = "Int. Ped."
            dgwECommerces.Columns("IntegrarPedidos").Width = 70
            dgwECommerces.Columns("DiasSincronizacaoPedidos").HeaderText = "Dias Sinc. Ped."
            dgwECommerces.Columns("DiasSincronizacaoPedidos").Width = 125
            dgwECommerces.Columns("IntegrarProdutos").HeaderText = "Int. Prod."
            dgwECommerces.Columns("IntegrarProdutos").Width = 70

            Dim ImageColumn As DataGridViewImageColumn = New DataGridViewImageColumn()

            ' The old image columns are removed before new ones are added, so repeated reloads
            ' don't stack duplicates. Adding them after the data columns makes "Editar"
            ' second-to-last and "Del" last, as the CellClick checks expect.
            If dgwECommerces.Columns.Contains("Editar") Then
                dgwECommerces.Columns.Remove("Editar")
            End If
            ImageColumn.Image = My.Resources.lapis
            dgwECommerces.Columns.Add(ImageColumn)
            ImageColumn.HeaderText = ""
            ImageColumn.Name = "Editar"
            ImageColumn.ToolTipText = "Editar"
            dgwECommerces.Columns("Editar").Width = 16

            If dgwECommerces.Columns.Contains("Del") Then
                dgwECommerces.Columns.Remove("Del")
            End If

            ImageColumn = New DataGridViewImageColumn()
            ImageColumn.Image = My.Resources.delete16
            dgwECommerces.Columns.Add(ImageColumn)
            ImageColumn.HeaderText = ""
            ImageColumn.Name = "Del"
            dgwECommerces.Columns("Del").Width = 16
        Else
            ' With an empty list, the grid is unbound and both image columns are dropped.
            dgwECommerces.DataSource = Nothing
            If dgwECommerces.Columns.Contains("Editar") Then
                dgwECommerces.Columns.Remove("Editar")
            End If
            If dgwECommerces.Columns.Contains("Del") Then
                dgwECommerces.Columns.Remove("Del")
            End If
        End If
    End Sub

    Private Sub cmbIntegrarPedido_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbIntegrarPedido.SelectedIndexChanged
        ' An order-integration value of 0 disables and clears the days box; any other value
        ' enables it with a default of 15.
        If ConversorHelper.Int(cmbIntegrarPedido.SelectedValue) = 0 Then
            txtDiasSincronizacaoPedidos.Enabled = False
            txtDiasSincronizacaoPedidos.Text = ""
        Else
            txtDiasSincronizacaoPedidos.Enabled = True
            txtDiasSincronizacaoPedidos.Text = "15"
        End If
    End Sub
End Class
