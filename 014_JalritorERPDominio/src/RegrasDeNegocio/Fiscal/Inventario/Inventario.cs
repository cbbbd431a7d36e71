/*
 * Builds, without executing anything, the T-SQL text of the stock inventory report: every method
 * returns a string that a caller runs or embeds. SQLInventarioEFD is the entry point. It starts
 * with the @DataInventario declaration and the ctePrecoTabela CTE from SQLInventarioCTEsPrimarias,
 * then adds the internal tax SQL, then one Select per stock type. Each stock-type Select is made
 * by SQLInventarioColunas plus joins, filters and SQLInventarioAgrupamento, and the Selects are
 * chained with UNION, followed by grain-specific UNION All branches. Because the column builder
 * reads @DataInventario and ctePrecoTabela, it only works after that prelude in the same batch.
 * The kardex helpers return parenthesized scalar subqueries that reference the outer aliases prod
 * and k.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.EFDICMSIPI.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.Inventario.Entidades;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Graos;
using ModelERP = Jalritor.ERP.Dominio.Repositorio.ModelERP;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Fiscal.Inventario
{
  public partial class Inventario
  {
    /// <summary>
    /// Data context used in two ways: its configuration records (ConfGeral, ConfGraos) are read
    /// while the SQL is built, and it is handed to the helper rule classes. Different configuration
    /// at call time therefore yields different SQL text.
    /// </summary>
    private DataBaseEntities _db;

    /// <summary>
    /// With no context given, the instance creates its own DataBaseEntities. A context that is
    /// passed in is shared with every helper class these methods create.
    /// </summary>
    public Inventario(DataBaseEntities db = null)
    {
      if (db == null)
        this._db = new DataBaseEntities();
      else
        this._db = db;
    }

    /// <summary>
    /// Retorna as colunas para serem agrupadas no Select do inventário EFD
    /// </summary>
    /// <param name="filtros"></param>
    /// <returns></returns>
    public string SQLInventarioEFD(Filtros filtros)
    {
      Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Estoque rnEstoque = new Estoque(_db);
      StringBuilder SQL = new StringBuilder();

      // SQLInventarioCTEsPrimarias converts the text with style 103, which reads day/month/year.
      // The formatting chosen here must produce that order, or the date is misread or the
      // conversion fails.
      SQL.AppendLine(SQLInventarioCTEsPrimarias(filtros.Data.Data(FormatHelper.FormatData.diaMesAno)));

      // The tax rules object shares the same context, so its SQL is built from the same
      // configuration snapshot as the rest of the query.
      Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos.AliquotasInternas rnIpi = new AliquotasInternas(_db);

      // Tax SQL for the company, built with the decree flag that also decides below whether the
      // CST 60 filter is used.
      string SQLTributacaoInternaProduto = rnIpi.SQLTributacaoInternaProduto(filtros.CodEmpresas, filtros.CreditoDecreto54308, true);

      // Appended with Append rather than AppendLine. The first Select is written directly after
      // this text; its leading space keeps the tokens apart.
      SQL.Append(SQLTributacaoInternaProduto);

      // Stays empty unless the motive is exactly "02". The Not In filter below is written only
      // when this list has items, so for other motives no product is excluded by it.
      List<int> codProdutosSaida = new List<int>();

      // This test is an exact comparison, while the later motive checks use Contains. A
      // TipoMotivoInventario holding more than one code therefore skips this lookup and the group
      // flag filter, but still enters the NCM/CEST block further down.
      if (filtros.TipoMotivoInventario.Equals("02"))
      {
        //Deve filtrar os produtos que devem considerar o estoque de terceiros
        //neste caso, pega todos os produtos que vendeu com o CST em OUTRAS
        //assim não precisa considerar as importações.
        //é gerado também o inventário de saida para zerar o valor apurado
        //não se deve verificar se a nota de venda foi para ZFM, 
        //pois mesmo que seja para ZFM, os produtos que foram entrada em estoque de terceiros sem o ICMS Próprio 
        //então, quando for vendido para a ZFM, o valor de entrada não pode ser computado no estoque
        //70 = 'Entrada de mercadoria recebida com débito do imposto de terceiros, cujas saídas foram tributadas pelo regime de débito do imposto 
        //e que tenha obrigação de ST'
        //para uns estados, mesmo se a venda foi para ZFM, também vai entrar no credito visto que terá que ser gerado CIAP
        codProdutosSaida = BuscaProdutosVendasDentroEstadoICMSTributado(filtros.CodEmpresas, filtros.Data, filtros.NCMs, filtros.CESTs);

      }

      // Own-stock branch. The ">" operator keeps only lots and products with a positive balance on
      // the date. The stock types come from ConfGeral.TipoEstoqueProprioEFDICMSIPI. tipoCusto 0
      // takes costs from the kardex. Clients are not matched in kardex lookups, and no map number
      // is added to the description.
      SQL.AppendLine(
        this.SQLInventarioColunas(
          ">",
          (this._db.ConfGeral.TipoEstoqueProprioEFDICMSIPI).ToString(),
          filtros.CodEmpresas,
          0,
          "Proprio",
          false,
          false));
      // These joins attach to the alias inv that closes the derived table returned by
      // SQLInventarioColunas; inv.Cod is the product code.
      SQL.AppendLine(" Join TAB_Produtos prod on prod.Cod = inv.Cod ");
      SQL.AppendLine(" Inner Join TAB_Empresas emp on inv.CodEmpresas = emp.Cod");
      SQL.AppendLine(" Left Join Tab_ProdutosGrupos gr on prod.CodProdutosGrupos = gr.Cod ");
      // Left join, so products without an IcmsInterno row are still listed, with null CST and
      // Aliquota.
      SQL.AppendLine(" Left join IcmsInterno cst on cst.CodProdutos = prod.Cod ");
      // Always true, so every later condition can be written starting with And, whichever of them
      // are present.
      SQL.AppendLine(" Where 1 = 1 ");
      // Rows with ClassificacaoGrupo 3 are kept out of the kardex branches. The grain branches
      // further down select those products through their own queries, which require
      // ClassificacaoGrupo = 3.
      SQL.AppendLine(" And isnull(prod.ClassificacaoGrupo,0) <> 3 ");
      if (filtros.FamiliaGrupoProdutos != null && filtros.FamiliaGrupoProdutos.Count > 0)
      {
        // Each family value goes through ListaTextosSQL. It must be either a quoted text such as
        // "'05'" or an integer such as "5"; anything else makes int.Parse throw before any SQL is
        // returned.
        SQL.AppendLine(" And gr.Familia in (" + ListaTextosSQL(filtros.FamiliaGrupoProdutos.Select(f => f.ToString())) + ")");
      }
      else
      {
        // Default used when no family is chosen: the two families '08' and '07' are left out.
        SQL.AppendLine(" And gr.Familia <> '08' and gr.Familia <> '07'");
      }
      //produtos com situação tributária 60
      //caso contem o tipo 02 - Em depositos em terceiros,
      //deve verificar os produtos que não devem considerar o credito
      if (filtros.TipoMotivoInventario.Equals("02"))
      {
        // gr comes from a left join, so isnull turns a missing group or a null flag into 0. Those
        // products pass the test; only groups with the flag set to 1 are removed.
        SQL.AppendLine(" And (Not isnull(gr.NaoConsiderarApuracaoCreditoICMSDecreto56541,0) = 1) ");
      }
      // Contains matches the codes anywhere in the motive text, so a value carrying "02" or "05"
      // among others still applies the product restrictions.
      if (filtros.TipoMotivoInventario.Contains("02") || filtros.TipoMotivoInventario.Contains("05"))
      {
        // At most one of three restrictions is applied, in this order of precedence: the decree
        // flag (CST 60), then the NCM list, then the CEST list. With the flag set, the NCMs and
        // CESTs are ignored here.
        if (filtros.CreditoDecreto54308)
        {
          SQL.AppendLine(" And cst.CST = 60 ");
        }
        else if (filtros.NCMs.Count > 0)
        {
          // codNcm is empty before the first item, which is what stops a leading " Or ";
          // afterwards it holds the last condition written. Example: NCMs {"1001","1005"} produce
          // " And ( prod.NCM like '1001%' Or  prod.NCM like '1005%' ) ".
          String codNcm = String.Empty;
          SQL.Append(" And (");
          foreach (string ncm in filtros.NCMs)
          {
            if (!String.IsNullOrWhiteSpace(codNcm))
            {
              SQL.Append(" Or ");
            }
            // The value is trimmed and its single quotes are doubled so it stays inside the
            // literal. The trailing % makes each NCM a prefix match, so "1001" also covers
            // "10019900".
            codNcm = " prod.NCM like '" + ncm.Trim().Replace("'", "''") + "%'";
            SQL.Append(codNcm);
          }
          SQL.AppendLine(" ) ");
        }
        else if (filtros.CESTs.Count > 0)
        {
          // Same first-item pattern as the NCM loop, applied to CEST prefixes.
          String cod = String.Empty;
          SQL.Append(" And (");
          foreach (string nc in filtros.CESTs)
          {
            if (!String.IsNullOrWhiteSpace(cod))
            {
              SQL.Append(" Or ");
            }
            cod = " prod.CEST like '" + nc.Trim().Replace("'", "''") + "%'";
            SQL.Append(cod);
          }
          SQL.AppendLine(" ) ");
        }
        //Caso não tenha o código na empresa indicando quais produtos de cada empresa que os códigos sejam == 02
        //não enviar o Cod Produto no SQL para que traga todos os produtos,
        //pois nenhum será considerado como estoque de terceiros

        if (codProdutosSaida.Count > 0)
        {
          // Removes the products returned by BuscaProdutosVendasDentroEstadoICMSTributado. The
          // Count guard matters because an empty list would produce "Not In ()", which SQL Server
          // rejects.
          SQL.AppendLine(" And prod.Cod Not In (" +
            string.Join(",", codProdutosSaida.ToList()) + ")");
        }
      }
      // Applied for every motive, not only "02"/"05". Each pair becomes one parenthesized
      // condition and the pairs are joined with Or. Example: {NCM "2106", CEST "17"} gives "
      // (prod.NCM like '2106%' And prod.CEST like '17%')"; with a blank CEST it gives " (prod.NCM
      // like '2106%')".
      if (filtros.NcmsCests.Count > 0)
      {
        String cod = String.Empty;
        SQL.Append(" And (");
        foreach (MV_NCMCEST ncmCest in filtros.NcmsCests)
        {
          if (!String.IsNullOrWhiteSpace(cod))
          {
            SQL.Append(" Or ");
          }
          cod = " (prod.NCM like '" + ncmCest.NCM.Trim().Replace("'", "''") + "%'";
          if (!String.IsNullOrWhiteSpace(ncmCest.CEST))
          {
            cod = cod + " And prod.CEST like '" + ncmCest.CEST.Trim().Replace("'", "''") + "%')";
          }
          else
            cod += ")";
          SQL.Append(cod);
        }
        SQL.AppendLine(" ) ");
      }

      // The group by has to cover every non-aggregated column of the Select from
      // SQLInventarioColunas. Adding a plain column there means adding it to
      // SQLInventarioAgrupamento as well.
      SQL.AppendLine(this.SQLInventarioAgrupamento());
      //adicionando os de terceiros sempre em unions,
      //não pode separar o TipoEstoque pois agrupei todos os selects
      //e caso o produto esteja cadastrado dentro do TAB_EmpresasProdutos com tipoMotivoInventario == 02 (estoque de terceiros)
      //ainda irá buscar os dados da kardex pegando o FIFO ou o ULTIMO custo
      //desta forma, não pode utilizar IF e sim somar os códigos dos locais de estoque existentes
      if (filtros.TipoMotivoInventario.Contains("01"))
      {

        //CTE para buscar os produtos que possuem os 
        //'CodLocaisDeTerceiros' e não está zerado o estoque
        if (!String.IsNullOrWhiteSpace(filtros.CodLocaisDeTerceiros) && !filtros.CodLocaisDeTerceiros.Equals("0"))
        {
          // UNION removes rows that are identical in all columns across the branches written so
          // far. Rows differing only in TipoEstoqueDescricao stay separate.
          SQL.AppendLine(" UNION ");
          // CodLocaisDeTerceiros is a comma list of stock types, parsed by ListaInteirosSQL inside
          // SQLInventarioColunas. When ControlaCliente is "S", the kardex lookups also match
          // CodClientes, giving one row per client.
          SQL.AppendLine(
          SQLInventarioColunas(
              ">",
              filtros.CodLocaisDeTerceiros,
              filtros.CodEmpresas,
              0,
              "DeTerceiros",              
              filtros.ControlaCliente.Equals("S"), false));
          // Every UNION branch is its own Select, so the joins are repeated. Unlike the own-stock
          // branch, no motive, NCM/CEST or excluded-product filters are added here; only the
          // classification and family filters are.
          SQL.AppendLine(" Join TAB_Produtos prod on prod.Cod = inv.Cod ");
          SQL.AppendLine(" Inner Join TAB_Empresas emp on inv.CodEmpresas = emp.Cod");
          SQL.AppendLine(" Left Join Tab_ProdutosGrupos gr on prod.CodProdutosGrupos = gr.Cod ");
          SQL.AppendLine(" Left join IcmsInterno cst on cst.CodProdutos = prod.Cod ");
          SQL.AppendLine(" Where 1 = 1 ");
          SQL.AppendLine(" And isnull(prod.ClassificacaoGrupo,0) <> 3 ");
          if (filtros.FamiliaGrupoProdutos != null && filtros.FamiliaGrupoProdutos.Count > 0)
          {
            SQL.AppendLine(" And gr.Familia in (" + ListaTextosSQL(filtros.FamiliaGrupoProdutos.Select(f => f.ToString())) + ")");
          }
          else
          {
            SQL.AppendLine(" And gr.Familia <> '08' and gr.Familia <> '07'");
          }
          SQL.AppendLine(SQLInventarioAgrupamento());
        }

        //CTE para buscar os produtos que possuem os 
        //'CodLocaisEmTerceiros' e não está zerado o estoque
        if (!String.IsNullOrWhiteSpace(filtros.CodLocaisEmTerceiros) && !filtros.CodLocaisEmTerceiros.Equals("0"))
        {
          // Same shape as the DeTerceiros branch, using the stock types listed in
          // CodLocaisEmTerceiros and the label "EmTerceiros".
          SQL.AppendLine(" UNION ");
          SQL.AppendLine(
          SQLInventarioColunas(
              ">",
              filtros.CodLocaisEmTerceiros,
              filtros.CodEmpresas,
              0,
              "EmTerceiros",              
              filtros.ControlaCliente.Equals("S"), false));
          SQL.AppendLine(" Join TAB_Produtos prod on prod.Cod = inv.Cod ");
          SQL.AppendLine(" Inner Join TAB_Empresas emp on inv.CodEmpresas = emp.Cod");
          SQL.AppendLine(" Left Join Tab_ProdutosGrupos gr on prod.CodProdutosGrupos = gr.Cod ");
          SQL.AppendLine(" Left join IcmsInterno cst on cst.CodProdutos = prod.Cod ");
          SQL.AppendLine(" Where 1 = 1 ");
          SQL.AppendLine(" And isnull(prod.ClassificacaoGrupo,0) <> 3 ");
          if (filtros.FamiliaGrupoProdutos != null && filtros.FamiliaGrupoProdutos.Count > 0)
          {
            SQL.AppendLine(" And gr.Familia in (" + ListaTextosSQL(filtros.FamiliaGrupoProdutos.Select(f => f.ToString())) + ")");
          }
          else
          {
            SQL.AppendLine(" And gr.Familia <> '08' and gr.Familia <> '07'");
          }
          SQL.AppendLine(SQLInventarioAgrupamento());
        }

        // Grain branches are written only when the motive contains "01" and ControlaGraos is set.
        // They are added after the kardex branches and joined with UNION All, so their rows are
        // not deduplicated.
        if (filtros.ControlaGraos)
        {
          // Gerar inventario com produtos de terceiros
          #region Inventario Produtos de Terceiros

          Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Graos graosRn = new Jalritor.ERP.Dominio.RegrasDeNegocio.Graos.Graos(_db);

          // UNION pairs columns by position. Every grain Select must keep the 15 columns in the
          // order of SQLInventarioColunas: CalculaCustoFifo, CodClientes, Cod, Descricao,
          // Referencia, UN, NCM, CST, Aliquota, TipoEstoque, TipoEstoqueDescricao, Empresa,
          // EstoqueAtual, ValorEstoque, CustoMedio.
          SQL.AppendLine(" UNION All ");
          SQL.AppendLine(" Select 0 as CalculaCustoFifo, ");
          SQL.AppendLine(" nt.CodClientes,");
          SQL.AppendLine(" prod.Cod,");
          SQL.AppendLine(" prod.Descricao,");
          SQL.AppendLine(" isnull(prod.Referencia,'') as Referencia,");
          SQL.AppendLine(" prod.UnidadeVenda as UN,");
          SQL.AppendLine(" isnull(prod.NCM, '') as NCM, ");
          SQL.AppendLine(" isnull(cst.CST,0) as CST,");
          SQL.AppendLine(" 0 as Aliquota, ");
          SQL.AppendLine(" 0 as TipoEstoque, ");
          SQL.AppendLine(" 'DeTerceiros' as TipoEstoqueDescricao,");
          SQL.AppendLine(" isnull(nullif(emp.AbreviaturaEmpresa, ''), convert(varchar, emp.Cod))  as Empresa, ");
          // The producer balance expression comes from Graos.SQLSaldoProdutor over the aliases nat
          // and it. The same expression is repeated in the Having clause, so only positive
          // balances come out.
          SQL.AppendLine(" isnull(" + graosRn.SQLSaldoProdutor("nat", "it", true, 2) + ",0) as EstoqueAtual,");
          SQL.AppendLine(" 0.0 as ValorEstoque, ");
          // The price of the deposit price type is divided by PesoSaco when that is positive,
          // otherwise by 1. Example: Preco 120 and PesoSaco 60 give 2; a missing or zero price
          // gives 0. ValorEstoque is left at 0.0 in this branch.
          SQL.AppendLine(
              " Case when isnull(pre.Preco,0) > 0 then pre.Preco / (case when isnull(prod.pesosaco,0) > 0 then prod.pesosaco else 1 end) else 0 End as CustoMedio ");
          SQL.AppendLine(
              " From Tab_Notas nt Inner Join TAB_NotasItens it on nt.Cod = it.CodNotas and nt.Situacao = 'N'");
          SQL.AppendLine(" Inner join tab_produtos prod on prod.cod=it.CodProdutos ");
          SQL.AppendLine(" Inner Join TAB_Empresas emp on emp.Cod = nt.CodEmpresas ");
          SQL.AppendLine(
              " Left Join TAB_NaturezaOperacaoGraos nat on nat.CodNaturezaOperacao = nt.CodNaturezaOperacao");
          // Left outer join, so a product without a price of type CodPrecosDeposito still appears,
          // with CustoMedio 0.
          SQL.AppendLine(
              " Left Outer Join TAB_ProdutosPrecos pre on pre.CodProdutos = prod.Cod and pre.CodProdutosPrecosTipos = " +
              filtros.CodPrecosDeposito);
          SQL.AppendLine(" Left join IcmsInterno cst on cst.CodProdutos = prod.Cod ");
          SQL.AppendLine(" Where 1 = 1");
          SQL.AppendLine(" And prod.ClassificacaoGrupo = 3");
          // The grain branches take one company code only, from filtros.CodEmpresas.
          SQL.AppendLine(" And emp.Cod = " + filtros.CodEmpresas);
          // Notes are counted up to and including the inventory date; only notes with Situacao 'N'
          // pass, a condition placed in the join.
          SQL.AppendLine(" And nt.DataEmissao <= " + "CONVERT(DATETIME,'" +
            filtros.Data.Data(FormatHelper.FormatData.diaMesAno) + "',103)");
          // Grouping by nt.CodClientes yields one row per producer and product, which is how
          // CodClientes is filled for this branch.
          SQL.AppendLine(
              " Group by nt.CodClientes,prod.Cod, prod.Descricao, isnull(prod.Referencia, ''), isnull(prod.NCM, ''), prod.UnidadeVenda,pre.Preco,prod.PesoSaco, cst.cst, isnull(nullif(emp.AbreviaturaEmpresa, ''), convert(varchar, emp.Cod))");
          SQL.AppendLine(" Having isnull(" + graosRn.SQLSaldoProdutor("nat", "it", true, 2) + ",0) > 0 ");

          #endregion

          #region consulta tabela InventarioGraos

          // Own grain stock read from the monthly TAB_InventarioGraos snapshot. AnoMes is compared
          // with filtros.Data formatted as six digits, year then month, so only the snapshot of
          // the inventory month is used. CodClientes is 0 and TipoEstoque is 1.
          SQL.AppendLine(" UNION All ");
          SQL.AppendLine(" Select 0 as CalculaCustoFifo, ");
          SQL.AppendLine(" 0 as CodClientes,");
          SQL.AppendLine(" prod.Cod, ");
          SQL.AppendLine(" prod.Descricao,");
          SQL.AppendLine(" isnull(prod.Referencia,'') as Referencia,");
          SQL.AppendLine(" prod.UnidadeVenda as UN,");
          SQL.AppendLine(" isnull(prod.NCM, '') as NCM,");
          SQL.AppendLine(" isnull(cst.CST,0) as CST,");
          SQL.AppendLine(" 0 as Aliquota, ");
          SQL.AppendLine(" 1 as TipoEstoque, ");
          SQL.AppendLine(" 'Proprio' as TipoEstoqueDescricao,");
          SQL.AppendLine(" isnull(nullif(emp.AbreviaturaEmpresa, ''), convert(varchar, emp.Cod))  as Empresa, ");
          SQL.AppendLine(" isnull(inv.EstoqueQuantidade,0) as EstoqueAtual,");
          SQL.AppendLine(" 0.0 as ValorEstoque, ");
          SQL.AppendLine(" isnull(inv.EstoquePreco,0) as CustoMedio ");
          SQL.AppendLine(" From TAB_InventarioGraos inv ");
          SQL.AppendLine(" Inner join tab_produtos prod on prod.cod = inv.CodProdutos ");
          SQL.AppendLine(" Inner Join TAB_Empresas emp on emp.Cod = inv.CodEmpresas ");
          SQL.AppendLine(" Left join IcmsInterno cst on cst.CodProdutos = prod.Cod ");
          SQL.AppendLine(" Where 1 = 1");
          SQL.AppendLine(" And emp.Cod = " + filtros.CodEmpresas);
          SQL.AppendLine(" And inv.AnoMes = " + filtros.Data.ToString("yyyyMM"));
          // Snapshot rows with zero, negative or null quantity are dropped.
          SQL.AppendLine(" And isnull(inv.EstoqueQuantidade,0) > 0");

          // Grain stock held at third parties is added only when
          // ConfGraos.ControlarEstoquesEmTerceirosInventario equals 1.
          if (this._db.ConfGraos.ControlarEstoquesEmTerceirosInventario == 1)
          {
            SQL.AppendLine(" UNION All ");
            SQL.AppendLine(" Select 0 as CalculaCustoFifo, ");
            SQL.AppendLine(" nt.CodClientes,");
            SQL.AppendLine(" prod.Cod,");
            SQL.AppendLine(" prod.Descricao,");
            SQL.AppendLine(" isnull(prod.Referencia,'') as Referencia,");
            SQL.AppendLine(" prod.UnidadeVenda as UN,");
            SQL.AppendLine(" isnull(prod.NCM, '') as NCM, ");
            SQL.AppendLine(" isnull(cst.CST,0) as CST,");
            SQL.AppendLine(" 0 as Aliquota, ");
            SQL.AppendLine(" 0 as TipoEstoque, ");
            SQL.AppendLine(" 'EmTerceiros' as TipoEstoqueDescricao,");
            SQL.AppendLine(" isnull(nullif(emp.AbreviaturaEmpresa, ''), convert(varchar, emp.Cod))  as Empresa, ");
            // Net quantity is the DepositoEmTerceiros quantity minus the
            // DepositoEmTerceirosDevolucao quantity. Example: 1000 sent and 300 returned give
            // EstoqueAtual 700.
            SQL.AppendLine(
                " isnull(sum(Case When natG.DepositoEmTerceiros = 1 Then it.QuantidadeLiquida Else 0 End),0) ");
            SQL.AppendLine(
                " - isnull(sum(Case When natG.DepositoEmTerceirosDevolucao = 1 Then it.QuantidadeLiquida Else 0 End),0) ");
            SQL.AppendLine(" as EstoqueAtual,");
            SQL.AppendLine(" 0.0 as ValorEstoque, ");
            // The cost source depends on configuration. With CustoMedioEstoqueProprio, the
            // own-stock snapshot price is reused; otherwise it is net value divided by net
            // quantity. Example: values 5000 - 1500 over quantities 1000 - 300 give 3500 / 700 =
            // 5.
            if (this._db.ConfGraos.CustoMedioEmTerceiros == ModelERP.CustoMedioEmTerceiros.CustoMedioEstoqueProprio)
            {
              // Top 1 ordered by AnoMes descending picks the latest snapshot not after the
              // inventory month, so a month without a snapshot falls back to an earlier one. With
              // no snapshot at all the cost is 0.
              SQL.AppendLine(" isnull((Select Top 1 EstoquePreco ");
              SQL.AppendLine("         From TAB_InventarioGraos ");
              SQL.AppendLine("         Where TAB_InventarioGraos.CodEmpresas = emp.Cod ");
              SQL.AppendLine("         And TAB_InventarioGraos.CodProdutos = prod.Cod ");
              SQL.AppendLine("         And AnoMes <= " + filtros.Data.ToString("yyyyMM") + " ");
              SQL.AppendLine("         Order By AnoMes Desc),0) ");
              SQL.AppendLine(" as CustoMedio ");
            }
            else
            {
              SQL.AppendLine(
                  " (isnull(sum(Case When natG.DepositoEmTerceiros = 1 Then it.ValorTotal Else 0 End),0) ");
              SQL.AppendLine(
                  " - isnull(sum(Case When natG.DepositoEmTerceirosDevolucao = 1 Then it.ValorTotal Else 0 End),0) ) / ");
              SQL.AppendLine(
                  " (isnull(sum(Case When natG.DepositoEmTerceiros = 1 Then it.QuantidadeLiquida Else 0 End),0) ");
              SQL.AppendLine(
                  " - isnull(sum(Case When natG.DepositoEmTerceirosDevolucao = 1 Then it.QuantidadeLiquida Else 0 End),0) )");
              SQL.AppendLine(" as CustoMedio ");
            }
            SQL.AppendLine(" From tab_notas nt ");
            SQL.AppendLine(
                " Inner join tab_notasitens it On nt.cod=it.codnotas And nt.Situacao = 'N'");
            SQL.AppendLine(" Inner Join TAB_NaturezaOperacaoGraos natG On natG.CodNaturezaOperacao = nt.CodNaturezaOperacao ");
            SQL.AppendLine(" Inner Join TAB_Empresas emp on emp.Cod = nt.CodEmpresas ");
            // Inner join on TAB_Clientes, so notes whose client has no row there are not counted.
            SQL.AppendLine(" Inner Join TAB_Clientes cli on cli.Cod = nt.CodClientes ");
            SQL.AppendLine(" Inner join tab_produtos prod on prod.cod=it.CodProdutos ");
            SQL.AppendLine(" Left join IcmsInterno cst on cst.CodProdutos = prod.Cod ");
            SQL.AppendLine(" Where 1 = 1");
            SQL.AppendLine(" And prod.ClassificacaoGrupo = 3 ");
            SQL.AppendLine(" And (natG.DepositoEmTerceiros = 1 Or natG.DepositoEmTerceirosDevolucao = 1) ");
            SQL.AppendLine(" And emp.Cod = " + filtros.CodEmpresas);
            SQL.AppendLine(" And nt.DataEmissao <= convert(datetime,'" +
              filtros.Data.Data(FormatHelper.FormatData.diaMesAno) + "', 103)");
            SQL.AppendLine(" Group by ");
            SQL.AppendLine(" emp.Cod,");
            SQL.AppendLine(" nt.CodClientes,");
            SQL.AppendLine(
                " prod.Cod, prod.Descricao, isnull(prod.Referencia, ''), isnull(prod.NCM, ''), prod.UnidadeVenda, cst.cst, isnull(nullif(emp.AbreviaturaEmpresa, ''), convert(varchar, emp.Cod))");
            // Keeps only producer/product groups whose net quantity is positive; fully returned
            // deposits produce no row.
            SQL.AppendLine(" Having (");
            SQL.AppendLine(
                "           isnull(sum(Case When natG.DepositoEmTerceiros = 1 Then it.QuantidadeLiquida Else 0 End),0) ");
            SQL.AppendLine(
                "           - isnull(sum(Case When natG.DepositoEmTerceirosDevolucao = 1 Then it.QuantidadeLiquida Else 0 End),0) ");
            SQL.AppendLine("         ) > 0  ");
          }

          // GetValueOrDefault treats a null setting as false, so this branch is written only when
          // the setting is explicitly true.
          if (this._db.ConfGraos.ControlarEstoquesDeTerceirosInventario.GetValueOrDefault())
          {
            SQL.AppendLine(" UNION All ");
            SQL.AppendLine(" Select 0 as CalculaCustoFifo, ");
            SQL.AppendLine(" nt.CodClientes,");
            SQL.AppendLine(" prod.Cod,");
            SQL.AppendLine(" prod.Descricao,");
            SQL.AppendLine(" isnull(prod.Referencia,'') as Referencia,");
            SQL.AppendLine(" prod.UnidadeVenda as UN,");
            SQL.AppendLine(" isnull(prod.NCM, '') as NCM, ");
            SQL.AppendLine(" isnull(cst.CST,0) as CST,");
            SQL.AppendLine(" 0 as Aliquota, ");
            SQL.AppendLine(" 0 as TipoEstoque, ");
            SQL.AppendLine(" 'DeTerceiros' as TipoEstoqueDescricao,");
            SQL.AppendLine(" isnull(nullif(emp.AbreviaturaEmpresa, ''), convert(varchar, emp.Cod))  as Empresa, ");
            // Net quantity held for third parties: DepositoDeTerceiros minus
            // DepositoDeTerceirosDevolucao quantities. Unlike the EmTerceiros branch, the cost
            // here is always net value over net quantity, with no configuration choice.
            SQL.AppendLine(
                " isnull(sum(Case When natG.DepositoDeTerceiros = 1 Then it.QuantidadeLiquida Else 0 End),0) ");
            SQL.AppendLine(
                " - isnull(sum(Case When natG.DepositoDeTerceirosDevolucao = 1 Then it.QuantidadeLiquida Else 0 End),0) ");
            SQL.AppendLine(" as EstoqueAtual,");
            SQL.AppendLine(" 0.0 as ValorEstoque, ");
            SQL.AppendLine(
                " (isnull(sum(Case When natG.DepositoDeTerceiros = 1 Then it.ValorTotal Else 0 End),0) ");
            SQL.AppendLine(
                " - isnull(sum(Case When natG.DepositoDeTerceirosDevolucao = 1 Then it.ValorTotal Else 0 End),0) ) / ");
            SQL.AppendLine(
                "(isnull(sum(Case When natG.DepositoDeTerceiros = 1 Then it.QuantidadeLiquida Else 0 End),0) ");
            SQL.AppendLine(
                "- isnull(sum(Case When natG.DepositoDeTerceirosDevolucao = 1 Then it.QuantidadeLiquida Else 0 End),0) )");
            SQL.AppendLine(" as CustoMedio ");
            SQL.AppendLine(" From tab_notas nt ");
            SQL.AppendLine(
                " Inner join tab_notasitens it On nt.cod=it.codnotas And nt.Situacao = 'N'");
            SQL.AppendLine(" Inner Join TAB_NaturezaOperacaoGraos natG On natG.CodNaturezaOperacao = nt.CodNaturezaOperacao ");
            SQL.AppendLine(" Inner Join TAB_Empresas emp on emp.Cod = nt.CodEmpresas ");
            SQL.AppendLine(" Inner Join TAB_Clientes cli on cli.Cod = nt.CodClientes ");
            SQL.AppendLine(" Inner join tab_produtos prod on prod.cod=it.CodProdutos ");
            SQL.AppendLine(" Left join IcmsInterno cst on cst.CodProdutos = prod.Cod ");
            SQL.AppendLine(" Where 1 = 1");
            SQL.AppendLine(" And prod.ClassificacaoGrupo = 3 ");
            SQL.AppendLine(" And (natG.DepositoDeTerceiros = 1 Or natG.DepositoDeTerceirosDevolucao = 1) ");
            SQL.AppendLine(" And emp.Cod = " + filtros.CodEmpresas);
            SQL.AppendLine(" And nt.DataEmissao <= convert(datetime,'" +
              filtros.Data.Data(FormatHelper.FormatData.diaMesAno) + "', 103)");
            SQL.AppendLine(" Group by ");
            SQL.AppendLine(" emp.Cod,");
            SQL.AppendLine(" nt.CodClientes,");
            SQL.AppendLine(
                " prod.Cod, prod.Descricao, isnull(prod.Referencia, ''), isnull(prod.NCM, ''), prod.UnidadeVenda, cst.cst, isnull(nullif(emp.AbreviaturaEmpresa, ''), convert(varchar, emp.Cod))");
            SQL.AppendLine(" Having (");
            SQL.AppendLine(
                "           isnull(sum(Case When natG.DepositoDeTerceiros = 1 Then it.QuantidadeLiquida Else 0 End),0) ");
            SQL.AppendLine(
                "           - isnull(sum(Case When natG.DepositoDeTerceirosDevolucao = 1 Then it.QuantidadeLiquida Else 0 End),0) ");
            SQL.AppendLine("         ) > 0  ");
          }
          #endregion
        }
      }

      // A single Order by at the end applies to the combined result of all branches, sorting it by
      // product code.
      SQL.AppendLine(" Order by prod.Cod ");

      return SQL.ToString();
    }

    /// <summary>
    /// Retorna a SQL para buscar o valor de estoque de acordo com a kardex
    /// </summary>
    /// <returns></returns>
    public string SQLEstoqueValorInventario(int codEmpresas, DateTime dataInventario, string controlaCliente = "N", int tipoEstoque = 1, bool retornaCliente = false)
    {
      // Used by the cost fallback inside the CASE below, through SQLCustoMedio for the given
      // company.
      Jalritor.ERP.Dominio.RegrasDeNegocio.Produto.Estoque.Estoque rnEstoque = new Estoque(_db);

      // The result is a parenthesized scalar subquery: the sum, over lots with a positive balance
      // on the date, of cost times balance. It uses the outer aliases prod (product) and k
      // (TipoEstoque, CodClientes), so the caller's query must define both.
      string SQLDataInventario = dataInventario.Data(FormatHelper.FormatData.diaMesAno);

      StringBuilder SQL = new StringBuilder();

      // The inner derived table yields one distinct row per product, lot and value; the outer Sum
      // adds the lots together.
      SQL.Append(@" (Select Sum(Valor) as Valor ");
      SQL.AppendLine(" From ( ");
      SQL.AppendLine(" 	Select distinct k0.CodProdutos, k0.Lote, ");
      // First case: lot-controlled product with group CalculoCusto 0. The lot's balance is priced
      // at the product's latest cost over all lots, because k1 has no lot filter while k2 does.
      // Example: latest product cost 10 and lot balance 5 give 50.
      SQL.AppendLine(" Case When prod2.ControlarLote = 1 and isnull(grup2.CalculoCusto,0) = 0 THEN ");
      SQL.AppendLine("    Case When ");
      // The When test repeats the Then expression word for word, since CASE cannot reuse a
      // computed value. Both copies must be kept identical when one is changed.
      SQL.AppendLine("    	Isnull((Select top(1) k1.CustoMedio * ");
      SQL.AppendLine("             Isnull((Select top(1) ");
      SQL.AppendLine("             k2.EstoqueAtual ");
      SQL.AppendLine("             From TAB_Kardex k2 ");
      SQL.AppendLine("             Where k2.CodProdutos = prod2.Cod ");
      SQL.AppendLine("             And k2.Lote = k0.Lote");
      SQL.AppendLine("             And k2.CodEmpresas = k0.CodEmpresas");
      SQL.AppendLine("             And k2.TipoEstoque = k0.TipoEstoque");
      if (controlaCliente.Equals("S"))
      {
        SQL.AppendLine("             And isnull(k2.CodClientes,0) = isnull(k0.CodClientes,0) ");
      }
      SQL.AppendLine("             And k2.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103)");
      // The latest kardex row is taken by highest Cod, with Data only as a tiebreak. Entries are
      // therefore assumed to be numbered in posting order.
      SQL.AppendLine("             Order by k2.Cod desc, k2.Data desc), 0)");
      SQL.AppendLine(" 		From TAB_Kardex k1 ");
      SQL.AppendLine(" 		Where k1.CodProdutos = prod2.Cod ");
      SQL.AppendLine(" 		And k1.CodEmpresas = k0.CodEmpresas ");
      SQL.AppendLine(" 		And k1.TipoEstoque = k0.TipoEstoque ");
      if (controlaCliente.Equals("S"))
      {
        SQL.AppendLine(" 		And isnull(k1.CodClientes,0) = isnull(k0.CodClientes,0) ");
      }
      SQL.AppendLine(" 		And k1.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103) ");
      SQL.AppendLine(" 		Order by k1.Cod desc, k1.Data desc ");
      SQL.AppendLine(" 			), 0) ");
      SQL.AppendLine("            > 0 ");
      SQL.AppendLine("    Then ");
      SQL.AppendLine("    	Isnull((Select top(1) k1.CustoMedio * ");
      SQL.AppendLine("             Isnull((Select top(1) ");
      SQL.AppendLine("             k2.EstoqueAtual ");
      SQL.AppendLine("             From TAB_Kardex k2 ");
      SQL.AppendLine("             Where k2.CodProdutos = prod2.Cod ");
      SQL.AppendLine("             And k2.Lote = k0.Lote");
      SQL.AppendLine("             And k2.CodEmpresas = k0.CodEmpresas");
      SQL.AppendLine("             And k2.TipoEstoque = k0.TipoEstoque");
      if (controlaCliente.Equals("S"))
      {
        SQL.AppendLine("             And isnull(k2.CodClientes,0) = isnull(k0.CodClientes,0) ");
      }
      SQL.AppendLine("             And k2.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103)");
      SQL.AppendLine("             Order by k2.Cod desc, k2.Data desc), 0)");
      SQL.AppendLine(" 		From TAB_Kardex k1 ");
      SQL.AppendLine(" 		Where k1.CodProdutos = prod2.Cod ");
      SQL.AppendLine(" 		And k1.CodEmpresas = k0.CodEmpresas ");
      SQL.AppendLine(" 		And k1.TipoEstoque = k0.TipoEstoque ");
      if (controlaCliente.Equals("S"))
      {
        SQL.AppendLine(" 		And isnull(k1.CodClientes,0) = isnull(k0.CodClientes,0) ");
      }
      SQL.AppendLine(" 		And k1.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103) ");
      SQL.AppendLine(" 		Order by k1.Cod desc, k1.Data desc ");
      SQL.AppendLine(" 			), 0) ");
      SQL.AppendLine("    Else ");
      // Fallback when the first case gives zero or less. The cost expression from
      // Estoque.SQLCustoMedio for prod.Cod is multiplied by the lot's latest balance.
      SQL.AppendLine(" 	    Isnull((Select top(1) " + rnEstoque.SQLCustoMedio(codEmpresas.ToString(), "prod.Cod", "k1.TipoEstoque"));
      SQL.AppendLine("            * k1.EstoqueAtual ");
      SQL.AppendLine(" 			From TAB_Kardex k1 ");
      SQL.AppendLine(" 			Where k1.CodProdutos = prod2.Cod ");
      SQL.AppendLine(" 			And k1.Lote = k0.Lote ");
      SQL.AppendLine(" 			And k1.CodEmpresas = k0.CodEmpresas ");
      SQL.AppendLine(" 			And k1.TipoEstoque = k0.TipoEstoque ");
      if (controlaCliente.Equals("S"))
      {
        SQL.AppendLine(" 			And isnull(k1.CodClientes,0) = isnull(k0.CodClientes,0) ");
      }
      SQL.AppendLine(" 			And k1.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103) ");
      SQL.AppendLine(" 			Order by k1.Cod desc, k1.Data desc ");
      SQL.AppendLine(" 			), 0) ");
      SQL.AppendLine("    End ");
      // Second case: product without lot control, or with CalculoCusto set. The value is the lot's
      // own latest CustoMedio times its latest EstoqueAtual, falling back to SQLCustoMedio when
      // that product is not positive.
      SQL.AppendLine(" Else ");
      SQL.AppendLine("    Case When ");
      SQL.AppendLine(" 	    Isnull((Select top(1) k1.CustoMedio * k1.EstoqueAtual ");
      SQL.AppendLine(" 			From TAB_Kardex k1 ");
      SQL.AppendLine(" 			Where k1.CodProdutos = prod2.Cod ");
      SQL.AppendLine(" 			And k1.Lote = k0.Lote ");
      SQL.AppendLine(" 			And k1.CodEmpresas = k0.CodEmpresas ");
      SQL.AppendLine(" 			And k1.TipoEstoque = k0.TipoEstoque ");
      if (controlaCliente.Equals("S"))
      {
        SQL.AppendLine(" 			And isnull(k1.CodClientes,0) = isnull(k0.CodClientes,0) ");
      }
      SQL.AppendLine(" 			And k1.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103) ");
      SQL.AppendLine(" 			Order by k1.Cod desc, k1.Data desc ");
      SQL.AppendLine(" 			), 0) ");
      SQL.AppendLine("            > 0 ");
      SQL.AppendLine("    Then ");
      SQL.AppendLine(" 	    Isnull((Select top(1) k1.CustoMedio * k1.EstoqueAtual ");
      SQL.AppendLine(" 			From TAB_Kardex k1 ");
      SQL.AppendLine(" 			Where k1.CodProdutos = prod2.Cod ");
      SQL.AppendLine(" 			And k1.Lote = k0.Lote ");
      SQL.AppendLine(" 			And k1.CodEmpresas = k0.CodEmpresas ");
      SQL.AppendLine(" 			And k1.TipoEstoque = k0.TipoEstoque ");
      if (controlaCliente.Equals("S"))
      {
        SQL.AppendLine(" 			And isnull(k1.CodClientes,0) = isnull(k0.CodClientes,0) ");
      }
      SQL.AppendLine(" 			And k1.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103) ");
      SQL.AppendLine(" 			Order by k1.Cod desc, k1.Data desc ");
      SQL.AppendLine(" 			), 0) ");
      SQL.AppendLine("    Else ");
      SQL.AppendLine(" 	    Isnull((Select top(1) " + rnEstoque.SQLCustoMedio(codEmpresas.ToString(), "prod.Cod", "k1.TipoEstoque"));
      SQL.AppendLine("            * k1.EstoqueAtual ");
      SQL.AppendLine(" 			From TAB_Kardex k1 ");
      SQL.AppendLine(" 			Where k1.CodProdutos = prod2.Cod ");
      SQL.AppendLine(" 			And k1.Lote = k0.Lote ");
      SQL.AppendLine(" 			And k1.CodEmpresas = k0.CodEmpresas ");
      SQL.AppendLine(" 			And k1.TipoEstoque = k0.TipoEstoque ");
      if (controlaCliente.Equals("S"))
      {
        SQL.AppendLine(" 			And isnull(k1.CodClientes,0) = isnull(k0.CodClientes,0) ");
      }
      SQL.AppendLine(" 			And k1.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103) ");
      SQL.AppendLine(" 			Order by k1.Cod desc, k1.Data desc ");
      SQL.AppendLine(" 			), 0) ");
      SQL.AppendLine("    End ");
      SQL.AppendLine(" END ");
      SQL.AppendLine(" as Valor ");
      SQL.AppendLine(" From TAB_Produtos prod2 ");
      SQL.AppendLine(" Inner Join TAB_ProdutosGrupos grup2 on grup2.Cod = prod2.CodProdutosGrupos ");
      SQL.AppendLine(" Inner Join TAB_kardex k0 on k0.CodProdutos = prod2.Cod ");
      // Correlates with the outer query's product, so this subquery returns one value for each
      // outer row.
      SQL.AppendLine(" Where prod2.Cod =  prod.Cod ");
      SQL.AppendLine(" And k0.CodEmpresas = " + codEmpresas.ToString());
      // Stock type taken from the outer alias k, not from a parameter.
      SQL.AppendLine(" 	And k0.TipoEstoque  = k.TipoEstoque ");
      // With retornaCliente, lots are also restricted to the outer row's client; without it, all
      // clients of that stock type are added into one value.
      if (retornaCliente)
      {
        SQL.AppendLine(" 			And isnull(k0.CodClientes,0) = k.CodClientes ");
      }
      // Only lots whose latest balance up to the date is positive contribute. Zero or negative
      // lots add nothing, even if they once had stock.
      SQL.AppendLine(" 	And Isnull((Select top(1) k1.EstoqueAtual ");
      SQL.AppendLine(" 		    From TAB_Kardex k1 ");
      SQL.AppendLine(" 		    Where k1.CodProdutos = prod2.Cod ");
      SQL.AppendLine(" 		    And k1.Lote = k0.Lote ");
      SQL.AppendLine(" 		    And k1.CodEmpresas = k0.CodEmpresas ");
      SQL.AppendLine(" 		    And k1.TipoEstoque = k0.TipoEstoque ");
      if (controlaCliente.Equals("S"))
      {
        SQL.AppendLine(" 			And isnull(k1.CodClientes,0) = isnull(k0.CodClientes,0) ");
      }
      SQL.AppendLine(" 		    And k1.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103) ");
      SQL.AppendLine(" 		    Order by k1.Cod desc, k1.Data desc ");
      SQL.AppendLine(" 			), 0) > 0 ");
      // Only kardex rows up to the date make a lot a candidate. Several rows of the same lot carry
      // the same Valor, so distinct collapses them into one before the Sum.
      SQL.AppendLine(" 	And k0.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103) ");
      SQL.AppendLine("  ) kardex ) ");

      return SQL.ToString();
    }

    /// <summary>
    /// Returns a parenthesized scalar subquery summing the column Campo from the latest kardex row
    /// of each lot with a positive balance on the date. It is limited to the given company and the
    /// own stock type from configuration, and is correlated with the outer alias prod.
    /// </summary>
    public string SQLEstoqueInventario(int codEmpresas, DateTime dataInventario)
    {
      string SQLDataInventario = dataInventario.Data(FormatHelper.FormatData.diaMesAno);

      StringBuilder SQL = new StringBuilder();

      SQL.Append(@" (Select Sum(Valor) as Valor ");
      SQL.AppendLine(" From ( ");
      SQL.AppendLine(" 	Select distinct k.CodProdutos, k.Lote, ");
      SQL.AppendLine(" 	       Isnull((Select top(1) k1.Campo ");
      SQL.AppendLine(" 			From TAB_Kardex k1 ");
      SQL.AppendLine(" 			Where k1.CodProdutos = prod2.Cod ");
      SQL.AppendLine(" 			And k1.Lote = k.Lote ");
      SQL.AppendLine(" 			And k1.CodEmpresas = k.CodEmpresas ");
      SQL.AppendLine(" 			And k1.TipoEstoque = k.TipoEstoque ");
      SQL.AppendLine(" 			And k1.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103) ");
      SQL.AppendLine(" 			Order by k1.Cod desc, k1.Data desc ");
      SQL.AppendLine(" 			), 0) as Valor ");
      SQL.AppendLine(" 	From TAB_Produtos prod2 ");
      SQL.AppendLine(" 	Inner Join TAB_kardex k on k.CodProdutos = prod2.Cod ");
      SQL.AppendLine(" 	Where prod2.Cod =  prod.Cod ");
      SQL.AppendLine(" 	And k.CodEmpresas = " + codEmpresas.ToString());
      // The stock type is read from ConfGeral while the text is built and written as a literal,
      // not taken from the outer query.
      SQL.AppendLine(" 	And k.TipoEstoque = " + _db.ConfGeral.TipoEstoqueProprioEFDICMSIPI.ToString());
      SQL.AppendLine(" 	And Isnull((Select top(1) k1.EstoqueAtual ");
      SQL.AppendLine(" 			From TAB_Kardex k1 ");
      SQL.AppendLine(" 			Where k1.CodProdutos = prod2.Cod ");
      SQL.AppendLine(" 			And k1.Lote = k.Lote ");
      SQL.AppendLine(" 			And k1.CodEmpresas = k.CodEmpresas ");
      SQL.AppendLine(" 			And k1.TipoEstoque = k.TipoEstoque ");
      SQL.AppendLine(" 			And k1.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103) ");
      SQL.AppendLine(" 			Order by k1.Cod desc, k1.Data desc ");
      SQL.AppendLine(" 			), 0) > 0 ");
      SQL.AppendLine(" 	and k.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103) ");
      SQL.AppendLine("  ) kardex ) ");

      return SQL.ToString();
    }

    /// <summary>
    /// Retorna a consulta para buscar as colunas de produtos relativa da kardex
    /// </summary>
    /// <param name="controlaCliente"></param>
    /// <param name="dataInventario"></param>
    /// <param name="retornaCliente"></param>
    /// <param name="operador"></param>
    /// <param name="codEmpresas"></param>
    /// <returns></returns>
    public string RetornaSQLKardexColunas(
      string controlaCliente,
      DateTime dataInventario,
      bool retornaCliente = false,
      string operador = " > ",
      int codEmpresas = 0)
    {
      // Returns the same kind of scalar subquery as SQLEstoqueInventario, but the balance test
      // uses operador. Example: " < " sums lots whose latest balance is negative. codEmpresas 0
      // correlates the company with the outer k instead of fixing it.
      string SQLDataInventario = dataInventario.Data(FormatHelper.FormatData.diaMesAno);

      StringBuilder SQL = new StringBuilder();

      SQL.AppendLine(" (Select Sum(Valor) as Valor ");
      SQL.AppendLine("  From ( ");
      SQL.AppendLine("          Select distinct k0.CodProdutos, k0.Lote,");
      SQL.AppendLine(" 	           Isnull((Select top(1) k1.Campo ");
      SQL.AppendLine(" 			   From TAB_Kardex k1 ");
      SQL.AppendLine(" 			   Where k1.CodProdutos = prod2.Cod ");
      SQL.AppendLine(" 			   And k1.Lote = k0.Lote ");
      SQL.AppendLine(" 			   And k1.CodEmpresas = k0.CodEmpresas ");
      SQL.AppendLine(" 			   And k1.TipoEstoque = k0.TipoEstoque ");
      SQL.AppendLine(" 			   And k1.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103) ");
      // With ControlaCliente "S", the latest-row lookup is limited to the same client as the
      // candidate row, so each client's lot is read separately.
      if (controlaCliente.Equals("S"))
      {
        SQL.AppendLine("         And isnull(k1.CodClientes,0) = isnull(k0.CodClientes,0) ");
      }
      SQL.AppendLine("			   Order by k1.Cod desc, k1.Data desc ");
      SQL.AppendLine(" 			   ), 0) as Valor ");
      SQL.AppendLine(" 	From TAB_Produtos prod2 ");
      SQL.AppendLine(" 	Inner Join TAB_kardex k0 on k0.CodProdutos = prod2.Cod ");
      SQL.AppendLine(" 	Where prod2.Cod =  prod.Cod ");
      // A positive company code is written as a literal; 0 or a negative value takes the company
      // from the outer k.CodEmpresas.
      if (codEmpresas > 0)
      {
        SQL.AppendLine(" 	And k0.CodEmpresas = " + codEmpresas.ToString());
      }
      else
      {
        SQL.AppendLine(" 	And k0.CodEmpresas = k.CodEmpresas ");
      }
      SQL.AppendLine(" 	And k0.TipoEstoque = k.TipoEstoque ");
      // retornaCliente ties candidate rows to the outer row's client, with null clients treated as
      // 0 on both sides.
      if (retornaCliente)
      {
        SQL.AppendLine("         And isnull(k0.CodClientes,0) = isnull(k.CodClientes,0) ");
      }
      SQL.AppendLine(" 	And Isnull((Select top(1) k1.EstoqueAtual ");
      SQL.AppendLine(" 			From TAB_Kardex k1 ");
      SQL.AppendLine(" 			Where k1.CodProdutos = prod2.Cod ");
      SQL.AppendLine(" 			and k1.Lote = k0.Lote ");
      SQL.AppendLine(" 			and k1.CodEmpresas = k0.CodEmpresas ");
      SQL.AppendLine(" 			and k1.TipoEstoque = k0.TipoEstoque ");
      SQL.AppendLine(" 			And k1.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103) ");
      if (controlaCliente.Equals("S"))
      {
        SQL.AppendLine("         And isnull(k1.CodClientes,0) = isnull(k0.CodClientes,0) ");
      }
      SQL.AppendLine(" 			order by k1.Cod desc, k1.Data desc ");
      // operador is inserted as written, so it must be a complete comparison operator such as " >
      // " or " <> ".
      SQL.AppendLine(" 			), 0) " + operador + " 0 ");
      SQL.AppendLine(" 	and k0.Data <= CONVERT(datetime, '" + SQLDataInventario + "', 103) ");
      SQL.AppendLine("  ) kardex ) ");

      return SQL.ToString();
    }

    /// <summary>
    /// Histórico do "Custo Médio" do controle de Estoque: SQLInventarioColunas, CommandType.Text
    /// cuja lógica inicial foi extraída dos fontes (pts. 370)
    ///
    /// Existia o campo Ent ou Sai resultando no custo médio no TAB_InventarioItens (preco /quantidade),
    ///   referente às notas de entrada ou saída, calculando a nota com base no custo_com_ICMS,
    ///   mas FISCALMENTE o produto com CONTROLAR_LOTE = 1, SÓ TEM ESTOQUE COM LOTE, SEM O LOTE
    ///   NÃO TEM ESTOQUE, este custo médio não era calculado na correta, então atualmente através
    ///   deste campo, no inventário é trazido os valores e quantidades existentes por produto-lote
    ///   se não for controlado lote é exibido o custo médio de todo estoque
    /// O campo 'de terceiros' não pode considerar os lotes pois aparentemente as empresa não fazem
    /// entrada e saída de estoque de terceiros por lote da forma que é feito nos estoques próprios
    /// e terceiros proprios. Se for considerado o Lote, quando faz o inventário, sempre estará em
    /// branco a resposta
    /// No caso do Tipo de estoque não será exibido o CustoMedioAnteriorCorrigido pois
    /// pode não haver, e se haver, estará desatualizado, pois não recalcula estoque antigo,
    ///  somente do ano vigente
    /// </summary>
    /// <param name="operador"></param>
    /// <param name="tipoEstoque"></param>
    /// <param name="codEmpresas"></param>
    /// <param name="tipoCusto"></param>
    /// <param name="tipoEstoqueDescricao"></param>
    /// <param name="tipoEstoqueControlaCliente"></param>
    /// <param name="mostrarNumeroMapa"></param>
    /// <returns></returns>
    public string SQLInventarioColunas(
      string operador,
      string tipoEstoque,
      int codEmpresas,
      int tipoCusto,
      string tipoEstoqueDescricao,
      bool tipoEstoqueControlaCliente,
      bool mostrarNumeroMapa)
    {
      // Returns an unterminated Select whose From is a three-level derived table aliased inv,
      // ready for the caller to append joins on prod, emp and cst, a Where clause and the group
      // by. The innermost level reads stock rows and kardex costs; the middle level picks
      // individual or global figures; the next one computes the value per lot. The outermost
      // Select then sums them per product.
      StringBuilder SQL = new StringBuilder();

      SQL.AppendLine(" Select ");
      SQL.AppendLine("     0 as CalculaCustoFifo, ");
      // Null clients become 0 so that rows with and without a client can be grouped and compared
      // in unions.
      SQL.AppendLine("     isnull(inv.CodClientes,0) as CodClientes, ");
      SQL.AppendLine("     prod.Cod, ");
      SQL.AppendLine("     inv.Descricao,");
      SQL.AppendLine("     isnull(prod.Referencia,'') as Referencia,");
      SQL.AppendLine("     inv.UN,");
      SQL.AppendLine("     prod.NCM,");
      SQL.AppendLine("     cst.CST,");
      SQL.AppendLine("     cst.Aliquota,");
      SQL.AppendLine("     inv.TipoEstoque, ");
      // The description is written into a string literal, so it must not contain a single quote.
      SQL.AppendLine("     '" + tipoEstoqueDescricao + "' as TipoEstoqueDescricao,");
      SQL.AppendLine(" 	  isnull(nullif(emp.AbreviaturaEmpresa, ''), convert(varchar, emp.Cod))  as Empresa, ");
      // Sums the per-lot rows of the inner levels into one figure per grouped product row.
      SQL.AppendLine(" 	 sum(inv.EstoqueAtual) as EstoqueAtual,");
      SQL.AppendLine(" 	 sum(inv.ValorEstoque) as ValorEstoque,");

      // With tipoCusto 4, CustoMedio is the latest ValorMedioComercial for the product and company
      // on or before @DataInventario, or 0. The quantities and values still come from the kardex.
      if (tipoCusto == 4)
      {
        SQL.AppendLine(" ISNULL( ");
        SQL.AppendLine(" (SELECT TOP 1 pvcm.ValorMedioComercial from TAB_ProdutosValorComercialMovimentacao pvcm ");
        SQL.AppendLine(" WHERE data<= @DataInventario ");
        SQL.AppendLine(" and pvcm.CodProdutos = prod.Cod ");
        SQL.AppendLine(" and pvcm.CodEmpresas = emp.Cod ");
        SQL.AppendLine(" order by pvcm.Data desc, pvcm.Cod desc),0) as CustoMedio ");
      }
      else
      {
        // Otherwise CustoMedio is the weighted average over lots. Example: lots (10 units, 100)
        // and (30 units, 240) give 340 / 40 = 8.5. A total quantity of 0 gives 0 instead of a
        // division error.
        SQL.AppendLine("   	(case sum(inv.EstoqueAtual) when 0 then 0 else ");
        SQL.AppendLine("   		convert(decimal(20, 8), sum(inv.ValorEstoque) / sum(inv.EstoqueAtual))");
        SQL.AppendLine("   	end) as CustoMedio");
      }

      SQL.AppendLine(" From (  ");
      SQL.AppendLine("	Select ");
      SQL.AppendLine("		inv.Cod, ");
      SQL.AppendLine("		inv.Descricao, ");
      SQL.AppendLine(" 		inv.UN,");
      SQL.AppendLine("        inv.TipoEstoque, ");
      SQL.AppendLine("   		inv.EstoqueAtual, ");
      SQL.AppendLine("   		inv.CodEmpresas, ");
      SQL.AppendLine("   		inv.CodClientes,");
      // Lots with zero or negative balance are valued at 0 but their quantity is still carried, so
      // negative balances reduce the summed EstoqueAtual.
      SQL.AppendLine("        (case when inv.EstoqueAtual <= 0 then 0 else");
      SQL.AppendLine("   			inv.CustoMedio * inv.EstoqueAtual");
      SQL.AppendLine("   		end) as ValorEstoque");
      SQL.AppendLine(" 	From (");
      SQL.AppendLine(" 		Select ");
      SQL.AppendLine("   			inv.cod,");
      SQL.AppendLine("   			inv.descricao,");
      SQL.AppendLine("   			inv.UN,");
      SQL.AppendLine("   			inv.TipoEstoque,");
      SQL.AppendLine("   			inv.CodEmpresas,");
      SQL.AppendLine("   			inv.CodClientes,");
      SQL.AppendLine("   			-- Caso tenha estoque individual (custo específico por lote ou produto sem lote), pega ele. Se não, pega o global");
      SQL.AppendLine("   			-- (é possível que ambos estejam zero, nesse caso o produto não tem inventário, apenas o custo, que vai pegar pelo custo atual ou manter o valor zero, conforme configuração ConsiderarCustoMedioAtualInventarioCustoRetroativoZero).");
      // operador decides whether the individual balance is used. Example with ">": individual 0
      // and global 12 give 12; individual 7 gives 7.
      SQL.AppendLine("   			case when inv.EstoqueIndividual " + operador + " 0 then");
      SQL.AppendLine("   				inv.EstoqueIndividual");
      SQL.AppendLine("   			else");
      SQL.AppendLine("   				inv.EstoqueGlobal ");
      SQL.AppendLine("   			end as EstoqueAtual,");
      // Cost precedence: individual cost, then global lot cost, then the last resort chosen by
      // configuration below.
      SQL.AppendLine("   			case when inv.CustoMedioIndividual <> 0 then");
      SQL.AppendLine("   				inv.CustoMedioIndividual");
      SQL.AppendLine("   			else ");
      SQL.AppendLine("   				case when inv.CustoMedioGlobal <> 0 then");
      SQL.AppendLine("   					inv.CustoMedioGlobal ");
      SQL.AppendLine("   				else ");


      // A null configuration value counts as false. In that case a product with no kardex cost
      // keeps cost 0 instead of the current cost from VIEW_ProdutosEstoque.
      if (this._db.ConfGeral.ConsiderarCustoMedioAtualInventarioCustoRetroativoZero ?? false)
        SQL.AppendLine("    				inv.CustoMedioEstoque ");
      else
        SQL.AppendLine("    				0 ");

      SQL.AppendLine(" 				end");
      SQL.AppendLine(" 			end as CustoMedio");
      SQL.AppendLine(" 		From  (");
      SQL.AppendLine(" ");
      // distinct collapses duplicate stock rows of the same product, type, company, lot and
      // client.
      SQL.AppendLine("        Select distinct prod.Cod, ");
      // With mostrarNumeroMapa, a non-empty RegistroMinisterio is added to the description after "
      // Mapa: "; an empty or null one leaves the description unchanged.
      if (mostrarNumeroMapa)
      {
        SQL.AppendLine("           prod.Descricao + case isnull(prod.RegistroMinisterio,'') when '' then '' ");
        SQL.AppendLine("                      else ' Mapa: ' + isnull(prod.RegistroMinisterio,'') End  ");
        SQL.AppendLine("           as Descricao, ");
      }
      else
      {
        SQL.AppendLine(" 	    prod.Descricao, ");
      }

      SQL.AppendLine(" 	    prod.UnidadeVenda as UN, ");
      SQL.AppendLine("            est.TipoEstoque,");
      SQL.AppendLine("            est.CodEmpresas,");
      SQL.AppendLine("            est.Lote,");
      SQL.AppendLine("		    est.CodClientes,");
      // Only tipoCusto 0, 2, 3 and 4 emit the three cost columns that the enclosing level reads.
      // Values 0 and 4 take them from the kardex lookups and the stock view.
      if (tipoCusto == 0 || tipoCusto == 4)
      {
        SQL.AppendLine("            isnull(custoLoteGlobal.CustoMedio, 0) as CustoMedioGlobal,");
        SQL.AppendLine("            isnull(custoIndividual.CustoMedio, 0)  as CustoMedioIndividual,");
        SQL.AppendLine("            isnull(vpe.CustoMedio, 0) as CustoMedioEstoque, ");
      }
      else
      {
        if (tipoCusto == 2)
        {
          // tipoCusto 2 uses the product's CustoCotacaoLiquido as the global cost. The individual
          // and stock costs are 0, so the precedence above lands on this value.
          SQL.AppendLine("            isnull(prod.CustoCotacaoLiquido, 0) As CustoMedioGlobal, ");
          SQL.AppendLine("            0 as CustoMedioIndividual,");
          SQL.AppendLine("            0 as CustoMedioEstoque, ");
        }
        else if (tipoCusto == 3)
        {
          // tipoCusto 3 uses the price from ctePrecoTabela as the global cost, which depends on
          // the CTE prelude being present in the batch.
          SQL.AppendLine("		    isnull(prc.Preco, 0) as CustoMedioGlobal, ");
          SQL.AppendLine("            0 as CustoMedioIndividual,");
          SQL.AppendLine("            0 as CustoMedioEstoque, ");
        }
      }

      // Balances always come from the two kardex lookups, whatever tipoCusto is, so only the cost
      // source changes between modes.
      SQL.AppendLine("            isnull(custoLoteGlobal.Estoque, 0)  as EstoqueGlobal,");
      SQL.AppendLine("            isnull(custoIndividual.Estoque, 0) as EstoqueIndividual");
      SQL.AppendLine("        From TAB_Produtos prod ");
      // Inner join with TAB_ProdutosEstoque, so only products with a stock record for a company,
      // type, lot and client are candidates; each such record is one inner row.
      SQL.AppendLine("        Inner Join TAB_ProdutosEstoque est on est.CodProdutos = prod.Cod  ");
      SQL.AppendLine("        Inner Join TAB_ProdutosGrupos grup on grup.Cod = prod.CodProdutosGrupos  ");
      SQL.AppendLine("        Left Outer Join TAB_ProdutosMarcas mar on mar.Cod = prod.CodProdutosMarcas 	");
      // Left outer join supplying the current average cost, used as the last cost fallback when
      // the configuration allows it.
      SQL.AppendLine("        Left Outer Join VIEW_ProdutosEstoque vpe ");
      SQL.AppendLine("               on vpe.CodProdutos = prod.Cod and vpe.TipoEstoque = est.TipoEstoque  ");
      SQL.AppendLine("               and vpe.CodEmpresas = est.CodEmpresas and vpe.CodProdutos = est.CodProdutos	");
      SQL.AppendLine(" ");
      SQL.AppendLine("    -- Produto controla lote custo global");
      // Global lot cost, used only for products with ControlarLote = 1 and group CalculoCusto 0
      // (null counts as 0). CustoMedio comes from the product's latest kardex row for the company
      // and type, any lot; Estoque is the latest balance of est.Lote. If the condition fails, the
      // apply returns no row and both become 0.
      SQL.AppendLine("        Outer Apply(");
      SQL.AppendLine("    		Select top(1) k.CustoMedio, k.Lote,");
      SQL.AppendLine("                   convert(decimal(20, 6), ");
      SQL.AppendLine("                         Isnull((Select top(1) k2.EstoqueAtual ");
      SQL.AppendLine("    							 From TAB_Kardex k2 ");
      SQL.AppendLine("    							 Where k2.CodProdutos = k.CodProdutos");
      SQL.AppendLine("    							 -- utilizar 'est' para o lote, pois no 'k' pode não existir registro referente ao estoque anterior.");
      SQL.AppendLine("    							    and isnull(k2.Lote,'') = isnull(est.Lote,'')");
      SQL.AppendLine("    							    and k2.CodEmpresas = est.CodEmpresas");
      SQL.AppendLine("    							    and k2.TipoEstoque = est.TipoEstoque");

      // With client-controlled stock types, the balance lookup is also limited to the stock
      // record's client, so each client's lot is valued separately.
      if (tipoEstoqueControlaCliente)//tipo estoque com clientes Controla Cliente (depósito, filiais em consigo, terceiros em terceiros, em terceiros...)
      {
        SQL.AppendLine("    							    and k2.CodClientes = est.CodClientes");
      }
      SQL.AppendLine("    							    and k2.Data <= @DataInventario");
      SQL.AppendLine("    						order by k2.Cod desc, k2.Data desc), 0)) as Estoque	");
      SQL.AppendLine("    					From TAB_Kardex k ");
      SQL.AppendLine("    					Where k.CodProdutos = prod.Cod	");
      SQL.AppendLine("    					and k.CodEmpresas = est.CodEmpresas ");
      SQL.AppendLine("    					and k.TipoEstoque = est.TipoEstoque ");

      if (tipoEstoqueControlaCliente)//tipo estoque com clientes Controla Cliente (depósito, filiais em consigo, terceiros em terceiros, em terceiros...)
      {
        SQL.AppendLine("    			        And k.CodClientes = est.CodClientes	");
      }
      SQL.AppendLine("    					and k.Data <= @DataInventario ");
      // This condition is the complement of the one in custoIndividual, so for a given product at
      // most one of the two lookups returns a row.
      SQL.AppendLine("    					and (prod.ControlarLote = 1 and isnull(grup.CalculoCusto, 0) = 0)");
      SQL.AppendLine("    				OrDer By k.Cod desc, k.Data desc ");
      SQL.AppendLine("       ) custoLoteGlobal");
      SQL.AppendLine(" ");
      SQL.AppendLine(" -- Produto controla lote custo individual, ou produto sem lote");
      // Individual cost: the latest kardex row of the same lot, giving both cost and balance. Used
      // for products without lot control, or with lot control and group CalculoCusto = 1.
      SQL.AppendLine(" 	    Outer Apply(");
      SQL.AppendLine(" 			Select top(1)  k.CustoMedio, k.EstoqueAtual as Estoque, k.Lote");
      SQL.AppendLine("                    From TAB_Kardex k");
      SQL.AppendLine("                    Where k.CodProdutos = prod.Cod");
      SQL.AppendLine("                    and isnull(k.Lote,'') = isnull(est.Lote,'')");
      SQL.AppendLine("                    and k.CodEmpresas = est.CodEmpresas");
      SQL.AppendLine("                    and k.TipoEstoque = est.TipoEstoque");
      if (tipoEstoqueControlaCliente)//tipo estoque com clientes Controla Cliente (depósito, filiais em consigo, terceiros em terceiros, em terceiros...)
      {
        SQL.AppendLine("                    and k.CodClientes = est.CodClientes");
      }
      SQL.AppendLine("                    and k.Data <= @DataInventario ");
      SQL.AppendLine("                    and ((isnull(prod.ControlarLote,0) = 0) ");
      SQL.AppendLine("                         or (grup.CalculoCusto = 1 and prod.ControlarLote = 1)");
      SQL.AppendLine("                    )  ");
      SQL.AppendLine("  			Order by k.Cod desc, k.Data desc ");
      SQL.AppendLine(" 	 ) custoIndividual	");
      // Top 1 without Order by returns any one matching price row, so a product with several type
      // 1 prices gets one of them.
      SQL.AppendLine("     Outer Apply (Select top 1 pr.Preco from ctePrecoTabela pr where pr.codprodutos = prod.cod) prc ");
      SQL.AppendLine("  ");
      // The stock type list passes through ListaInteirosSQL: each item is reprinted as an integer,
      // and a non-numeric item throws FormatException before the query exists.
      SQL.AppendLine("       Where est.TipoEstoque in (" + ListaInteirosSQL(tipoEstoque) + ")");
      SQL.AppendLine("         And isnull(prod.ClassificacaoGrupo,0) <> 3");
      SQL.AppendLine(" 	-- Para verificar se é maior do que zero, soma ambos, pois nunca deve vir valor nos dois campos. Ou é global ou é individual.");
      // Since only one lookup returns a row per product, adding both balances tests the one that
      // applies. Example with ">": global 0 and individual 4 give 4, so the row is kept.
      SQL.AppendLine("         And isnull(custoLoteGlobal.Estoque,0) + isnull(custoIndividual.Estoque,0) " + operador + " 0 ");
      SQL.AppendLine("         And est.CodEmpresas = " + codEmpresas.ToString());
      // Each nesting level is aliased inv; the outermost alias is the one the caller's joins and
      // group by refer to.
      SQL.AppendLine("         ) inv");
      SQL.AppendLine("      ) inv");
      SQL.AppendLine(") inv");

      return SQL.ToString();
    }

    public string SQLInventarioCTEsPrimarias(string data)
    {
      StringBuilder SQL = new StringBuilder();

      SQL.AppendLine(" declare @DataInventario date ");
      SQL.AppendLine(" set @DataInventario = CONVERT(datetime, '" + data + "', 103) ");
      SQL.AppendLine("; with ctePrecoTabela as ( ");
      SQL.AppendLine("	Select pr.CodProdutos, pr.Preco from TAB_ProdutosPrecos pr where pr.CodProdutosPrecosTipos = 1 ");
      SQL.AppendLine(")");

      return SQL.ToString();
    }

    /// <summary>
    /// Group by matching the non-aggregated columns of SQLInventarioColunas plus the joined prod,
    /// cst and emp columns. It yields one row per client, product, stock type and company.
    /// </summary>
    public string SQLInventarioAgrupamento()
    {
      StringBuilder SQL = new StringBuilder();

      SQL.AppendLine(
          " group by isnull(inv.CodClientes,0), inv.Cod, prod.Cod, inv.Descricao, inv.UN, prod.NCM, cst.CST, cst.Aliquota, inv.TipoEstoque, inv.CodEmpresas, emp.Cod, emp.AbreviaturaEmpresa, prod.Referencia ");

      return SQL.ToString();
    }

    /// <summary>
    /// Builds a standalone Where clause over the aliases est, prod and grup, the aliases of the
    /// innermost Select in SQLInventarioColunas. Zero codClientes or codProdutosMarcas, a blank
    /// group or family list, and pisCofins "T" each mean no filter. tipoEstoque and codFornecedores
    /// are not read.
    /// </summary>
    public string SQLInventarioFiltros(int codClientes, string situacao, string codProdutosGrupos, string familiaProdutos, int codProdutosMarcas, string pisCofins, int tipoEstoque, int codFornecedores)
    {

      string SQL = " Where 1 = 1 ";

      if (codClientes > 0)
      {
        SQL += " And est.CodClientes = " + codClientes.ToString();
      }

      // Only "A" and "I" add an active filter; any other situacao lists active and inactive
      // products alike.
      switch (situacao)
      {
        case "A":
          SQL += " And prod.Ativo = 1 ";
          break;
        case "I":
          SQL += " And prod.ativo = 0 ";
          break;
      }

      if (!String.IsNullOrWhiteSpace(codProdutosGrupos))
      {
        SQL += " And prod.CodProdutosGrupos in (" + ListaInteirosSQL(codProdutosGrupos) + ") ";
      }

      if (!String.IsNullOrWhiteSpace(familiaProdutos))
      {
        // Families are split on commas and formatted by ListaTextosSQL, so each one must be a
        // quoted text or an integer.
        SQL += " and grup.Familia in (" + ListaTextosSQL(familiaProdutos.Split(',')) + ")";
      }

      if (codProdutosMarcas > 0)
      {
        SQL += " And prod.codProdutosMarcas = " + codProdutosMarcas.ToString();
      }

      if (pisCofins != "T")
      {
        // Any value other than "T" must parse as an integer after trimming; otherwise int.Parse
        // throws FormatException. Products with a null PisCofins match the value 0.
        SQL += " And isnull(prod.PisCofins, 0) = " + int.Parse(pisCofins.Trim()).ToString();
      }

      // Always added, so grain-classified products are excluded whatever other filters are chosen.
      SQL += " And isnull(prod.ClassificacaoGrupo,0) <> 3 ";

      return SQL;
    }

    /// <summary>
    /// Splits on commas, trims, parses each item as int and joins them again. Example: " 1, 3 "
    /// gives "1,3". An empty item, as in "" or "1,,2", makes int.Parse throw FormatException.
    /// </summary>
    private static string ListaInteirosSQL(string valores)
    {
      return string.Join(",", valores.Split(',').Select(v => int.Parse(v.Trim()).ToString()));
    }

    /// <summary>
    /// Items wrapped in single quotes are rebuilt with their inner quotes doubled; every other item
    /// must parse as an integer and is reprinted. Example: "'a'b'" gives "'a''b'", " 7 " gives "7",
    /// and "ab" throws FormatException.
    /// </summary>
    private static string ListaTextosSQL(IEnumerable<string> valores)
    {
      return string.Join(",", valores.Select(v =>
      {
        string t = v.Trim();
        // The length check keeps a lone "'" from counting as a quoted item; it falls through to
        // int.Parse and throws.
        if (t.Length >= 2 && t.StartsWith("'") && t.EndsWith("'"))
          return "'" + t.Substring(1, t.Length - 2).Replace("'", "''") + "'";
        return int.Parse(t).ToString();
      }));
    }
  }
}
