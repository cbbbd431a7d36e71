' This partial of MOD_PDV holds point-of-sale helpers for combo drop-down sizing, for hiding,
' showing and swapping rows in a form's first TableLayoutPanel and resizing the form to match, and
' for module licensing, sale taxes, Pix and POS printer lists. Most data routines branch on
' Configuracao.Rede: in Servidor mode they call WS, a REST endpoint or a web-service query, and
' otherwise they read local tables or return a default. The tax routine loads the sale items from
' their serialized file and sends them out for calculation. It then writes the per-item ST, FCP-ST
' and IPI values back into that same file and returns their sum. The row helpers find the table
' through the control's form, so the control must belong to a form whose top-level
' TableLayoutPanel contains it.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Net
Imports System.Drawing.Printing

Imports System.Runtime.InteropServices
Imports Evvavex.Cryptography.Aes
Imports Evvavex.Serialization.Json
Imports Evvavex.Util
Imports Jalritor.ERP.PDV.WS_AlvoLin
Partial Public Class MOD_PDV


#Region "Ajustes em modal"

    ''' <summary>
    ''' The item count is read when this runs, so call it after the combo has been filled.
    ''' </summary>
    Public Sub AjustaAlturaComboBox(ByVal cmbCombo As ComboBox)
        If cmbCombo.Items.Count < 10 Then
            ' Under 10 items each row gets 5 extra pixels: ItemHeight 15 and 4 items give 80; no
            ' items give 1, the least the control takes. From 10 items on, the height is fixed at
            ' 10 plain rows, e.g. 150.
            cmbCombo.DropDownHeight = Math.Max(1, (cmbCombo.ItemHeight + 5) * cmbCombo.Items.Count)
        Else
            cmbCombo.DropDownHeight = cmbCombo.ItemHeight * 10
        End If
    End Sub

    ''' <summary>
    ''' The drop-down is widened to the widest displayed text and is never made narrower than the
    ''' combo itself. For example, a combo 200 wide whose longest text measures 350 gets 350, and
    ''' text measuring 900 is capped at 800. Each item is cast to DataRowView, so this only works
    ''' for combos bound to a DataTable or DataView.
    ''' </summary>
    Public Sub AjustaLarguraDropDownComboBox(ByVal cmbCombo As ComboBox)
        Dim dropDownWidth As Integer = cmbCombo.Width
        Dim itemText As String
        Dim itemWidth As Integer

        ' The Graphics object comes from the control so measurements match its device, and Using
        ' disposes it once the loop ends.
        Using g As Graphics = cmbCombo.CreateGraphics
            For Each item As DataRowView In cmbCombo.Items
                itemText = CStr(item(cmbCombo.DisplayMember))
                itemWidth = TextRenderer.MeasureText(g, itemText, cmbCombo.Font).Width
                If itemWidth > dropDownWidth Then dropDownWidth = itemWidth
            Next
        End Using

        'esse eu limitei a um valor que não sobrescreva a label posição
        If dropDownWidth > 800 Then
            dropDownWidth = 800
        End If

        cmbCombo.DropDownWidth = dropDownWidth
    End Sub

#End Region

#Region "FORMAS DE PAGAMENTO"

    ''' <summary>
    ''' No network-mode branch here: the client position data always comes from WS.
    ''' </summary>
    Public Function CarregaDadosPosicaoCliente(ByVal codClientes As Integer) As DataTable
        Return WS.CarregaDadosPosicaoCliente(codClientes)
    End Function

    ''' <summary>
    ''' In Servidor mode the answer comes from WS. Otherwise the encrypted PlanoContratado value is
    ''' read from TAB_ConfiguradorGeral, decrypted and split on '#'. Its fourth segment is treated
    ''' as a comma-separated list of module codes. For example, a segment of "3,7,12" with module 7
    ''' gives True. Any exception while reading, decrypting or parsing ends in False.
    ''' </summary>
    Public Function VerificarModuloAtivo(ByVal modulo As AtualizacaoDataBase.Enumerados.ModuloMenuEnum.ModuloMenu) As Boolean
        Dim cod_modulo = CInt(modulo)
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            Return WS.VerificarModuloAtivo(cod_modulo)
        End If

        Try
            Dim plano_contratado As String = PegaCampo("TAB_ConfiguradorGeral", "PlanoContratado", 1, "", "Cod")
            If (Not String.IsNullOrEmpty(plano_contratado)) Then
                Dim plano_decriptografado As String = AesHelper.DecryptText(plano_contratado)
                Dim opcoes_plano As String() = plano_decriptografado.Split("#")
                If (opcoes_plano.Length > 0) Then
                    If (Not String.IsNullOrEmpty(opcoes_plano(3))) Then
                        ' Integer.Parse accepts surrounding spaces, so "3, 7" parses. An empty
                        ' entry such as "3,,7" throws, and the Catch turns that into False.
                        Dim codigo_modulos As List(Of Integer) = opcoes_plano(3).Split(",").Select(Function(n As String) Integer.Parse(n)).ToList()
                        Return codigo_modulos.Contains(cod_modulo)
                    End If
                End If
            End If
        Catch ex As Exception
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Because form is Object, Text is resolved late, so any object with a writable Text property
    ''' works. The suffix is appended on every call, so calling this twice repeats it.
    ''' </summary>
    Public Sub AjustarMensagemMenuFiscal(form As Object)
        If (VerificarSeEmpresaUsaPaf()) Then
            form.text += " - MENU FISCAL INACESSÍVEL NESTA TELA"
        End If
    End Sub

#End Region

#Region "Impostos ST"

    ''' <summary>
    ''' Returns 0 without touching the item file when tax calculation is off or the mode is not
    ''' Servidor. Otherwise every item's ST, FCP-ST and IPI values are rewritten and their total is
    ''' returned.
    ''' </summary>
    Public Function CalcularImpostos(ByVal CodClientes As Integer,
                                     ByVal CodNaturezaOperacao As Integer,
                                     ByVal valorDescontoGlobal As Decimal,
                                     ByVal valorAcrescimoGlobal As Decimal,
                                     ByVal valorFreteGlobal As Decimal) As Decimal

        If Not Configuracao.CalcularImpostos Then
            Return 0
        End If

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then

            Dim lista As New List(Of Entidades.ItemVenda)
            Entidades.Serializacao(Of Entidades.ItemVenda).Deserialize(lista, Entidades.Enumerados.pathArquivo.ItemVenda)

            Dim listaString As New List(Of Entidades.ProdutoImpostos)
            ' The API is only called when client, operation nature and company are all positive.
            ' Otherwise listaString stays empty, and the loop below zeroes the taxes of every
            ' item.
            If CodClientes > 0 And CodNaturezaOperacao > 0 And Configuracao.CodEmpresas > 0 Then

                Dim listaProdutos As New List(Of Entidades.VendaItemImposto)
                For Each item In lista
                    ' CodChave carries the item number so the response can be matched back to each
                    ' item. When an item has no lots, DefaultIfEmpty supplies an empty
                    ' ItemVendaLotes and its Lote is used. The company is sent once on the header,
                    ' not per item.
                    listaProdutos.Add(New Entidades.VendaItemImposto With {.CodChave = item.Item,
                                                                           .CodEmpresas = 0,
                                                                           .CodProdutos = item.CodProdutos,
                                                                           .Servico = False,
                                                                           .Lote = ConversorHelper.String(item.Lotes.DefaultIfEmpty(New Entidades.ItemVendaLotes).First().Lote),
                                                                           .ValorUnitario = ConversorHelper.Decimal(item.ValorUnitario),
                                                                           .QuantidadeLiquida = ConversorHelper.Decimal(item.Quantidade),
                                                                           .ValorDescontoUnitario = ConversorHelper.Decimal(item.ValorDescontoUnitario),
                                                                           .PercentualDesconto = ConversorHelper.Decimal(item.PercentualDesconto),
                                                                           .ValorAcrescimoUnitario = 0,
                                                                           .PercentualDescontoRegraPromocao = item.PercentualDescontoRegraPromocao,
                                                                           .ValorDescontoUnitarioRegraPromocao = item.ValorDescontoUnitarioRegraPromocao})
                Next


                Dim vendaImposto As New Entidades.VendaImposto
                vendaImposto.CodClientes = CodClientes
                vendaImposto.CodClientesInscricoes = 0
                vendaImposto.CodEmpresas = Configuracao.CodEmpresas
                vendaImposto.CodNaturezaOperacao = CodNaturezaOperacao
                vendaImposto.ValorAcrescimoGlobal = valorAcrescimoGlobal
                vendaImposto.ValorDescontoGlobal = valorDescontoGlobal
                vendaImposto.ValorFreteGlobal = valorFreteGlobal
                vendaImposto.ItensVenda = listaProdutos

                ' The serialized VendaImposto is posted to CalculaImpostos with the bearer header
                ' from PegarParameterheder. The reply is read as a list of ProdutoImpostos.
                Dim resultado = New Util.API.Comunicacao(Me.url, "CalculaImpostos").asParameterHeader(Me.PegarParameterheder()).PostJsonAsync(JsonHelper.SerializeObject(vendaImposto))
                listaString = JsonHelper.DeserializeObject(Of List(Of Entidades.ProdutoImpostos))(resultado)
            End If


            Dim valorImpostos As Decimal = 0
            For Each item In lista
                ' Items with no match in the reply get zero taxes. For example, a match with ST
                ' 4.50, FCP-ST 0.90 and IPI 1.10 adds 6.50 to the total.
                Dim produto = listaString.Find(Function(x) x.CodChave = item.Item)
                If produto Is Nothing Then
                    item.ValorICMSFCPST = 0
                    item.ValorICMSST = 0
                    item.ValorIPI = 0
                Else
                    item.ValorICMSFCPST = produto.ValorICMSFCPST
                    item.ValorICMSST = produto.ValorICMSST
                    item.ValorIPI = produto.ValorIPI
                End If
                valorImpostos += item.ValorICMSFCPST + item.ValorICMSST + item.ValorIPI
            Next

            ' Writing the list back after the loop stores each item's tax values in the shared
            ' ItemVenda file, not only in the returned total.
            Entidades.Serializacao(Of Entidades.ItemVenda).Serialize(lista, Entidades.Enumerados.pathArquivo.ItemVenda)

            Return valorImpostos

        Else
            Return 0
        End If

    End Function

    ''' <summary>
    ''' Builds the single Authorization header, "Bearer " followed by Configuracao.token, that the
    ''' tax API call needs.
    ''' </summary>
    Private Function PegarParameterheder() As List(Of Jalritor.Util.API.Entidades.ParameterHeader)
        Dim lista As New List(Of Jalritor.Util.API.Entidades.ParameterHeader)
        Dim param As New Jalritor.Util.API.Entidades.ParameterHeader
        param.Name = "Authorization"
        param.Value = "Bearer " & Configuracao.token
        lista.Add(param)
        Return lista
    End Function

#End Region

#Region "Pix"

    ''' <summary>
    ''' Returns ExceptionMessage when the JSON holds one. The Throw for a blank message falls into
    ''' the Catch, as do invalid JSON and a null result, and all of these return the raw text
    ''' unchanged.
    ''' </summary>
    Public Function DesserializarErroPix(json As String) As String
        Try
            Dim erro = JsonHelper.DeserializeObject(Of Entidades.ErroPix)(json)
            If String.IsNullOrWhiteSpace(erro.ExceptionMessage) Then
                Throw New Exception(json)
            End If
            Return erro.ExceptionMessage
        Catch ex As Exception
            Return json
        End Try
    End Function

    ''' <summary>
    ''' Only Servidor mode asks WS; in any other mode the answer is False.
    ''' </summary>
    Public Function VerificaFormaPagamentoPix(ByVal CodNotas As Integer) As Boolean
        'Rede standalone
        Dim ds As New DataSet
        Dim qtd As String = ""
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            Return WS.VerificaFormaPagamentoPix(CodNotas)
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Only Servidor mode asks WS; in any other mode the result is an empty string.
    ''' </summary>
    Public Function RealizaDevolucaoPix(ByVal CodNotas As Integer) As String
        'Rede standalone
        Dim ds As New DataSet
        Dim qtd As String = ""
        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            Return WS.RealizaDevolucaoPix(CodNotas)
        Else
            Return qtd
        End If
    End Function

#End Region

#Region "Troca código do produto nas vendas e notas pela referência"

    ''' <summary>
    ''' With no As clause the result is an Object holding a String. For code 123 and reference
    ''' "ABC-9", the reference is returned only when the TrocarCodigoProdutoPelaReferencia flag is
    ''' on. A blank reference or a disabled flag gives "123".
    ''' </summary>
    Public Function RetornaCodigoProdutoReferencia(ByVal codProdutos As Integer, ByVal referencia As String)
        Dim sCodProduto As String = String.Empty

        Dim trocaReferenciaNoLugarCod As Boolean = ConversorHelper.Bool(PegaCampo("TAB_ConfiguradorGeral", "TrocarCodigoProdutoPelaReferencia", 1, "", "Cod"))

        'Se não vier nada na referêcia ou mesmo a flag não estiver ativa usa o código mesmo
        sCodProduto = codProdutos

        If trocaReferenciaNoLugarCod AndAlso Not String.IsNullOrWhiteSpace(referencia) Then
            sCodProduto = referencia
        End If

        Return sCodProduto
    End Function

#End Region

    ''' <summary>
    ''' Servidor mode lists the printers linked to the user's web communication manager, through
    ''' PegaDataSetWS. Other modes read the local printer table filtered by user. Both queries
    ''' return Cod and Descricao, the value and display columns that CarregaCombo is given.
    ''' </summary>
    Public Sub MontaComboIntegracoesPOS(cmbCombo As ComboBox, codUsuarios As Integer)
        Dim sql As New StringBuilder
        Dim dtConsulta As DataTable = Nothing

        If Configuracao.Rede = Entidades.Enumerados.TipoRede.Servidor Then
            sql.AppendLine(" SELECT imp.Cod, ")
            sql.AppendLine("        imp.Descricao ")
            sql.AppendLine(" FROM TAB_GerenciadoresComunicacaoWeb gen ")
            sql.AppendLine(" INNER JOIN TAB_GerenciadoresComunicacaoWebImpressoras genImp ON genImp.CodGerenciadoresComunicacaoWeb = gen.Cod ")
            sql.AppendLine(" INNER JOIN TAB_Impressoras imp ON imp.Cod = genimp.CodImpressoras ")
            sql.AppendLine(" INNER JOIN TAB_Usuarios usr ON usr.CodGerenciadoresComunicacaoWeb = gen.Cod ")
            sql.AppendLine($" WHERE usr.Cod = {codUsuarios} ")

            Dim ds = PegaDataSetWS(sql.ToString)
            dtConsulta = ds.Tables(0)
        Else

            Dim ds As New DataSet

            sql.AppendLine(" SELECT Cod, ")
            sql.AppendLine(" DescricaoDispositivo AS Descricao ")
            sql.AppendLine(" FROM TAB_GerenciadoresComunicacaoWebImpressoras ")
            sql.AppendLine($" WHERE codUsuarios = {codUsuarios} ")
            ds = modiDB.ConsultaSQLDataSet(sql.ToString)

            dtConsulta = ds.Tables(0)

        End If

        CarregaCombo(cmbCombo, "", "Cod", "Descricao", sql.ToString, dtConsulta, True)

    End Sub


#Region "CORREÇÕES TELA DE PRODUTO"

    ''' <summary>
    ''' Usado primeiro na tela de produtos para ocultar as linhas e exibir corretamente na impressão
    ''' </summary>
    Public Sub OcultaLinhaTablePanel(ByRef painel As Control, Optional ByVal atualizaModal As Boolean = False, Optional ByRef form As Form = Nothing)
        ' The table searched is the first TableLayoutPanel directly in the form's Controls, not
        ' one nested in another container. The row is collapsed to absolute height 0, and every
        ' control in it is disabled and hidden.
        Dim tab As TableLayoutPanel = painel.FindForm().Controls.OfType(Of TableLayoutPanel)().FirstOrDefault()

        If IsNothing(painel) Then
            Exit Sub
        End If

        Dim linha As Object = tab.GetRow(painel)

        tab.RowStyles(CInt(linha)).SizeType = SizeType.Absolute
        tab.RowStyles(CInt(linha)).Height = 0

        For Each ctrl As Control In tab.Controls
            If tab.GetRow(ctrl) = linha Then
                ctrl.Enabled = False
                ctrl.Visible = False
            End If
        Next

        ' Layout is forced before AjustaTamanhoModal measures, so the collapsed row is already
        ' accounted for.
        tab.PerformLayout()

        If atualizaModal Then
            Me.AjustaTamanhoModal(tab, form, 100)
        End If

    End Sub

    ''' <summary>
    ''' A row reads as hidden only when it is Absolute with height 0, which is the state
    ''' OcultaLinhaTablePanel leaves. A row designed that way also reads as hidden.
    ''' </summary>
    Public Function LinhaVisivel(ByRef painel As Control) As Boolean
        Dim tab As TableLayoutPanel = painel.FindForm().Controls.OfType(Of TableLayoutPanel)().FirstOrDefault()

        If IsNothing(painel) Then
            Return False
        End If

        Dim linha As Object = tab.GetRow(painel)

        Return tab.RowStyles(CInt(linha)).SizeType <> SizeType.Absolute OrElse tab.RowStyles(CInt(linha)).Height <> 0
    End Function

    ''' <summary>
    ''' Ocultar as linhas de um table panel layout. Atenção, a tabela deve ter tamanho absoluto e não pode ter a propriedadd autoSize
    ''' </summary>
    Public Sub OcultaLinhaTablePanel(ParamArray paineis As Control())
        ' Each control goes through the single-control overload with its defaults, so the form is
        ' never resized here.
        For Each painel As Control In paineis
            Call OcultaLinhaTablePanel(painel)
        Next
    End Sub

    Public Sub MostraLinhaTablePanel(painel As Control)
        Dim tab As TableLayoutPanel = painel.FindForm().Controls.OfType(Of TableLayoutPanel)().FirstOrDefault()

        If IsNothing(painel) Then
            Exit Sub
        End If

        Dim linha As Object = tab.GetRow(painel)

        ' The row becomes AutoSize, not whatever size style it had before it was hidden. A row
        ' that was Absolute 30 grows to fit its content.
        tab.RowStyles(CInt(linha)).SizeType = SizeType.AutoSize

        For Each ctrl As Control In tab.Controls
            If tab.GetRow(ctrl) = linha Then
                ctrl.Enabled = True
                ctrl.Visible = True
            End If
        Next

        tab.PerformLayout()
    End Sub

    Public Sub MostraLinhaTablePanel(ParamArray paineis As Control())
        For Each painel As Control In paineis
            Call MostraLinhaTablePanel(painel)
        Next
    End Sub

    ''' <summary>
    ''' Swaps the contents of two rows column by column. If either control is outside the table's
    ''' rows, GetRow gives -1 and nothing moves.
    ''' </summary>
    Public Sub TrocaLinhasTabela(ByVal painel1 As Control, ByVal painel2 As Control)
        Dim tab As TableLayoutPanel = painel1.FindForm().Controls.OfType(Of TableLayoutPanel)().FirstOrDefault()
        Dim Linha1 = tab.GetRow(painel1)
        Dim Linha2 = tab.GetRow(painel2)

        If Linha1 < 0 OrElse Linha1 >= tab.RowCount OrElse Linha2 < 0 OrElse Linha2 >= tab.RowCount Then
            Exit Sub
        End If

        ' Both rows are captured before any control moves. Otherwise the second capture would pick
        ' up controls already placed in Linha2.
        Dim linha1Controls(tab.ColumnCount - 1) As Control
        For i = 0 To tab.ColumnCount - 1
            linha1Controls(i) = tab.GetControlFromPosition(i, Linha1)
        Next

        Dim linha2Controls(tab.ColumnCount - 1) As Control
        For i = 0 To tab.ColumnCount - 1
            linha2Controls(i) = tab.GetControlFromPosition(i, Linha2)
        Next

        For i = 0 To tab.ColumnCount - 1
            tab.Controls.Remove(linha1Controls(i))
            tab.Controls.Add(linha1Controls(i), i, Linha2)
        Next

        For i = 0 To tab.ColumnCount - 1
            tab.Controls.Remove(linha2Controls(i))
            tab.Controls.Add(linha2Controls(i), i, Linha1)
        Next
    End Sub

    ''' <summary>
    ''' Recalcular altura do layout.
    ''' Manter o layout e a propriedade AutoSize do form definido como Growth or Adjust (AutoSizeMode)
    ''' </summary>
    Public Sub AjustaTamanhoModal(ByVal table As TableLayoutPanel, ByRef form As Form, Optional ByVal folga As Integer = 100)
        ' Adds up, for each visible control, its height plus the height of the first row style,
        ' then adds the slack. For example, visible controls of 40 and 60 with a row height of 20
        ' give 60 + 80 = 140, and the form height becomes 240. Controls sharing a row are each
        ' counted.
        Dim alturaTelas As Integer = 0
        For Each ctrl As Control In table.Controls
            If ctrl.Visible = True Then
                alturaTelas = alturaTelas + (ctrl.Height + table.RowStyles(0).Height)
            End If
        Next
        form.Height = alturaTelas + folga
    End Sub

#End Region

    ''' <summary>
    ''' A plain data holder for a product code, description, barcode and lot, with no behaviour of
    ''' its own.
    ''' </summary>
    Public Class ProdutoCodigoBarras
        Public Property Cod As Integer
        Public Property Descricao As String
        Public Property CodigoBarra As String
        Public Property Lote As String
    End Class

End Class
