Imports System.IO
''' <summary>
''' Builds a fixed-width product text file from the header data and its product list; Gerar writes
''' two header lines and then one line per product.
''' </summary>
Public Class clsCampariProdutos
    ''' <summary>
    ''' Holds the output path, the field values for the two header lines and the product list that
    ''' Gerar actually reads. The number after each field is the width Gerar requests for it.
    ''' </summary>
    Public Class cCabecalho
        Public Arquivo As String
        ' Cabeçalho
        Public TipoRegistoCabecalho As String '1
        Public IdentificadorCabecalho As String '10  "XM_TABELA "
        Public DataArquivo As String '8 aaaammdd
        ' Indentificador de Empresa
        Public TipoRegistroIdentificador As String '1
        Public CNPJAgenteDistribuicao As String '14
        ' lista de itens
        Public Produtos As New iProdutos

    End Class
    Public Class iProdutos
        Public Itens As New ArrayList
        ''' <summary>
        ''' Itens is an untyped ArrayList, and Gerar casts each element to cProdutos, so adding any
        ''' other type makes the write loop throw InvalidCastException.
        ''' </summary>
        Public Sub Add(cProdutos As cProdutos)
            Me.Itens.Add(cProdutos)
        End Sub
    End Class
    Public Class cProdutos
        Public TipoRegistro As String '1
        Public CNPJFornecedor As String '18
        Public RazaoSocialFornecedor As String '30
        Public CodigoProduto As String '14 codigo material SAP
        Public TipoEmbalagem As String '1
        Public CodigoBarras As String '14 Codigo Joanesburgo 
        Public TipoCodigoBarras As String '1
        Public NomeProduto As String '100
        Public DivisaoProduto As String '40
        Public CampoReservado1 As String '30 Brancos
        Public StatusProduto As String '1
        Public CampoReservado2 As String '27 Brancos
    End Class

    Public Cabecalho As New cCabecalho
    ''' <summary>
    ''' Gerar never reads this field; only items added to Cabecalho.Produtos reach the file.
    ''' </summary>
    Public Produtos As New iProdutos

    Private modiCam As New MOD_Campari
    Private ff As Integer
    Private Linha As String
    ''' <summary>
    ''' Writes to a .tmp sibling of Arquivo and renames it only after every line is written and the
    ''' file is closed, so the final name appears only for a complete file. Returns String.Empty on
    ''' success, and errors propagate as exceptions.
    ''' </summary>
    Public Function Gerar() As String


        ' FreeFile returns the next unused VB file number, and OpenMode.Output creates or
        ' overwrites the .tmp file.
        ff = FreeFile()
        FileOpen(ff, Cabecalho.Arquivo.Replace(".txt", ".tmp"), OpenMode.Output)

        Try
        ' The formatter gets the same file number before any field is formatted.
        modiCam.ff = ff

        ' The requested widths are 1+10+8, so the first header line is built from 19 characters of
        ' fields.
        Linha = modiCam.Formata(Cabecalho.TipoRegistoCabecalho, 1, MOD_Campari.TipoCampo.Texto) 'Tipo de Registro
        Linha &= modiCam.Formata(Cabecalho.IdentificadorCabecalho, 10, MOD_Campari.TipoCampo.Texto) 'Identificador
        Linha &= modiCam.Formata(Cabecalho.DataArquivo, 8, MOD_Campari.TipoCampo.Data, "yyyyMMdd") 'Data
        PrintLine(ff, Linha)
        Linha = modiCam.Formata(Cabecalho.TipoRegistroIdentificador, 1, MOD_Campari.TipoCampo.Texto) 'Tipo de Registro
        Linha &= modiCam.Formata(Cabecalho.CNPJAgenteDistribuicao, 14, MOD_Campari.TipoCampo.Numero) 'CNPJ
        PrintLine(ff, Linha)

        ' Escrever os produtos
        For Each cProdutos As cProdutos In Cabecalho.Produtos.Itens
            ' The twelve requested widths sum to 277 per product line
            ' (1+18+30+14+1+14+1+100+40+30+1+27).
            Linha = modiCam.Formata(cProdutos.TipoRegistro, 1, MOD_Campari.TipoCampo.Texto) 'Tipo de Registro
            Linha &= modiCam.Formata(cProdutos.CNPJFornecedor, 18, MOD_Campari.TipoCampo.Texto) 'CNPJ
            Linha &= modiCam.Formata(cProdutos.RazaoSocialFornecedor, 30, MOD_Campari.TipoCampo.Texto) 'Razão Social
            Linha &= modiCam.Formata(cProdutos.CodigoProduto, 14, MOD_Campari.TipoCampo.Texto) 'Código Produto
            Linha &= modiCam.Formata(cProdutos.TipoEmbalagem, 1, MOD_Campari.TipoCampo.Numero) 'Tipo Embalagem
            Linha &= modiCam.Formata(cProdutos.CodigoBarras, 14, MOD_Campari.TipoCampo.Texto) 'Código de Barras
            Linha &= modiCam.Formata(cProdutos.TipoCodigoBarras, 1, MOD_Campari.TipoCampo.Numero) 'Tipo Código de Barras
            Linha &= modiCam.Formata(cProdutos.NomeProduto, 100, MOD_Campari.TipoCampo.Texto) 'Nome Produto
            Linha &= modiCam.Formata(cProdutos.DivisaoProduto, 40, MOD_Campari.TipoCampo.Texto) 'Divisão Produto
            Linha &= modiCam.Formata(cProdutos.CampoReservado1, 30, MOD_Campari.TipoCampo.Texto) 'Campo Reservado
            Linha &= modiCam.Formata(cProdutos.StatusProduto, 1, MOD_Campari.TipoCampo.Texto) 'Status Produto
            Linha &= modiCam.Formata(cProdutos.CampoReservado2, 27, MOD_Campari.TipoCampo.Texto) 'Campo Reservado

            PrintLine(ff, Linha)
        Next
        Finally
            ' Runs even when formatting throws, which releases the file number; in that case the
            ' move below is skipped and the .tmp file is left behind.
            FileClose(ff)
        End Try

        ' File.Move throws IOException when a file already exists at Arquivo, so the destination
        ' must not exist before Gerar runs.
        File.Move(Cabecalho.Arquivo.Replace(".txt", ".tmp"), Cabecalho.Arquivo)

        Return String.Empty

    End Function
End Class
''' <summary>
''' Uses the same pattern for sales: one header line, then one fixed-width line per sale record
''' taken from Cabecalho.Notas.
''' </summary>
Public Class clsCampariVendas
    Public Class cCabecalho
        Public Arquivo As String
        ' Cabeçalho
        Public TipoRegisto As String '1
        Public Identificador As String '7  "XM_VENDA"
        Public CNPJFornecedor As String '14 indica o fabricante dos produtos que irão aparecer neste arquivo
        ' lista de notas
        Public Notas As New iNotas

    End Class
    Public Class iNotas
        Public Itens As New ArrayList
        ''' <summary>
        ''' Gerar casts every element to cNotas, so only cNotas instances may be added.
        ''' </summary>
        Public Sub Add(cNotas As cNotas)
            Me.Itens.Add(cNotas)
        End Sub
    End Class
    Public Class cNotas
        Public TipoRegistro As String '1
        Public CNPJAgenteDistribuicao As String '14
        Public IdentificacaoCliente As String '18
        Public DataTransacao As String '8 aaaammdd
        Public NumeroDocumento As String '20
        Public CodigoProduto As String '14 Codigo Joanesburgo 
        Public Quantidade As String '20
        Public PrecoVenda As String '8
        Public CodigoVendedor As String '20
        Public CampoReservado As String '10 Brancos
        Public TipoDocumento As String '1
        Public CEP As String '9
        Public CodigoLote As String '13 Codigo Joanesburgo 
        Public ValidadeLote As String '6  (YYYYMM)
        Public DiaValidadeLote As String '2
        Public PedidoSugerido As String '1
        Public PrecoVendaDolar As String '8
        Public TipoUnidade As String '4

    End Class

    Public Cabecalho As New cCabecalho
    ''' <summary>
    ''' Gerar reads Cabecalho.Notas and not this field, so records added here are not written.
    ''' </summary>
    Public ForcaVendas As New iNotas

    Private modiCam As New MOD_Campari
    Private ff As Integer
    Private Linha As String
    ''' <summary>
    ''' Writes to the .tmp path first and renames it to Arquivo only after the file is closed. It
    ''' returns String.Empty on success.
    ''' </summary>
    Public Function Gerar() As String

        ' Gerar Arquivo
        ff = FreeFile()
        FileOpen(ff, Cabecalho.Arquivo.Replace(".txt", ".tmp"), OpenMode.Output)

        Try
        modiCam.ff = ff

        ' Criar o Cabeçalho
        Linha = modiCam.Formata(Cabecalho.TipoRegisto, 1, MOD_Campari.TipoCampo.Texto) 'Tipo de Registro
        Linha &= modiCam.Formata(Cabecalho.Identificador, 7, MOD_Campari.TipoCampo.Texto) 'Identificador
        ' The header fields are 1+7+14 characters wide, 22 in total.
        Linha &= modiCam.Formata(Cabecalho.CNPJFornecedor, 14, MOD_Campari.TipoCampo.Numero) 'CNPJ
        PrintLine(ff, Linha)

        ' Escrever as notas e itens
        For Each cNotas As cNotas In Cabecalho.Notas.Itens
            Linha = modiCam.Formata(cNotas.TipoRegistro, 1, MOD_Campari.TipoCampo.Texto) 'Tipo de Registro
            Linha &= modiCam.Formata(cNotas.CNPJAgenteDistribuicao, 14, MOD_Campari.TipoCampo.Numero) 'CNPJ
            Linha &= modiCam.Formata(cNotas.IdentificacaoCliente, 18, MOD_Campari.TipoCampo.Texto) 'Identificação
            Linha &= modiCam.Formata(cNotas.DataTransacao, 8, MOD_Campari.TipoCampo.Data, "yyyyMMdd") 'Data Transação
            Linha &= modiCam.Formata(cNotas.NumeroDocumento, 20, MOD_Campari.TipoCampo.Texto) 'Número Documento
            Linha &= modiCam.Formata(cNotas.CodigoProduto, 14, MOD_Campari.TipoCampo.Numero) 'Código Produto
            ' The mask has 15 integer digits, a separator and 4 decimals, which is 20 characters
            ' and matches the requested width of 20.
            Linha &= modiCam.Formata(cNotas.Quantidade, 20, MOD_Campari.TipoCampo.Numero, "000000000000000.0000") 'Quantidade
            ' "00000.00" is 8 characters, matching the width of 8; the dollar price further down
            ' uses the same mask and width.
            Linha &= modiCam.Formata(cNotas.PrecoVenda, 8, MOD_Campari.TipoCampo.Numero, "00000.00") 'Preço de Venda
            Linha &= modiCam.Formata(cNotas.CodigoVendedor, 20, MOD_Campari.TipoCampo.Texto) 'Código Vendedor
            Linha &= modiCam.Formata(cNotas.CampoReservado, 10, MOD_Campari.TipoCampo.Texto) 'Campo Reservado
            Linha &= modiCam.Formata(cNotas.TipoDocumento, 1, MOD_Campari.TipoCampo.Texto) 'Tipo de Documento
            ' "00000-000" is 5 digits, a hyphen and 3 digits, 9 characters in total, matching the
            ' width of 9.
            Linha &= modiCam.Formata(cNotas.CEP, 9, MOD_Campari.TipoCampo.Numero, "00000-000") 'CEP
            Linha &= modiCam.Formata(cNotas.CodigoLote, 13, MOD_Campari.TipoCampo.Texto) 'Codigo lote
            ' Lot validity is split into a year-month field of 6 characters and a separate day
            ' field of 2, using masks "yyyyMM" and "dd".
            Linha &= modiCam.Formata(cNotas.ValidadeLote, 6, MOD_Campari.TipoCampo.Data, "yyyyMM") 'Validade lote
            Linha &= modiCam.Formata(cNotas.DiaValidadeLote, 2, MOD_Campari.TipoCampo.Data, "dd") 'Dia validade lote
            Linha &= modiCam.Formata(cNotas.PedidoSugerido, 1, MOD_Campari.TipoCampo.Texto) 'Pedido Sugerido
            Linha &= modiCam.Formata(cNotas.PrecoVendaDolar, 8, MOD_Campari.TipoCampo.Numero, "00000.00") 'Preço de Venda em Dolar
            Linha &= modiCam.Formata(cNotas.TipoUnidade, 4, MOD_Campari.TipoCampo.Numero) 'Tipo de Unidade
            ' The seventeen widths sum to 177 per sale line.
            PrintLine(ff, Linha)
        Next
        Finally
            ' Closes the file even if a field fails to format; the rename below then does not run.
            FileClose(ff)
        End Try

        ' Throws if a file already exists at Arquivo; on success only the final .txt name remains.
        File.Move(Cabecalho.Arquivo.Replace(".txt", ".tmp"), Cabecalho.Arquivo)

        Return String.Empty

    End Function
End Class
