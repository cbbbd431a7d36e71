/*
 * Loads the tax settings of a set of companies and appends one Empresa entry per company to
 * Venda.Empresa. A single query joins each company with its city to get the state and IBGE city
 * code. Each row is then copied field by field: missing numbers become defaults and numeric flag
 * columns become booleans. If no company is found, the load stops with a business-rule exception.
 */
using Evvavex.RegrasPromocoes;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Impostos;
using Jalritor.Impostos.Cadastros;
using Jalritor.Util.UI;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Impostos
{
    public partial class CalculoImpostos
    {
        /// <summary>
        /// codEmpresas holds the company codes to load. The entries are added to Venda.Empresa, and
        /// nothing here clears that list first.
        /// </summary>
        private void CarregarDadosEmpresa(List<int> codEmpresas)
        {
            // This is an inner join, so a company whose CodCidades has no matching city row is
            // dropped. Codes in codEmpresas that match no company are skipped without an error.
            var listEmpresa = (from emp in db.TAB_Empresas
                               join cid in db.TAB_Cidades on emp.CodCidades equals cid.Cod
                               where codEmpresas.Contains(emp.Cod)
                               select new
                               {
                                   emp.Cod,
                                   emp.ContribuinteIPI,
                                   emp.OptanteROTST,
                                   emp.AliquotaPIS,
                                   emp.AliquotaCOFINS,
                                   emp.AliquotaPISRetencao,
                                   emp.AliquotaCOFINSRetencao,
                                   emp.AliquotaCSLL,
                                   emp.ISSQN,
                                   emp.IRRF,
                                   emp.INSS,
                                   emp.CRT,
                                   emp.IncluirFreteBaseCalculoPisCofins,
                                   emp.IncluirIPIBaseCalculoPisCofins,
                                   emp.IncluirDespesasAcessoriasBaseCalculoPISCofins,
                                   emp.NaoIncluirValorFreteBaseICMS,
                                   emp.CNAE,
                                   emp.AliquotaSimplesNacional,
                                   emp.TaxaUPF,
                                   emp.DiminuirValorICMSBaseCalculoPisCofinsEntrada,
                                   emp.DiminuirValorICMSBaseCalculoPisCofinsSaida,
                                   emp.DiminuirFCPIcmsBaseCalculoPisCofinsSaida,
                                   cid.Estado,
                                   cid.CodCidadeIBGE,
                                   emp.ValorIRRFDispensadoRetencao,
                                   emp.ValorPisCofinsCSLLDispensadoRetencao
                               }).ToList();



            // This throws only when none of the requested codes produced a row. Having only some
            // of them missing is accepted.
            if (listEmpresa == null || listEmpresa.Count == 0)
                throw new RegraDeNegocioException("Empresa não informado para calcular os impostos.");

            foreach (var empresa in listEmpresa)
            {
                var empresaEntidade = new Empresa();
                // The entry is added to the list before its fields are filled. Every copied value
                // is therefore visible through Venda.Empresa once the loop ends.
                Venda.Empresa.Add(empresaEntidade);

                empresaEntidade.Cod = empresa.Cod;
                // A missing CRT is treated as 1 before it is converted to CodigoRegimeTributario.
                empresaEntidade.CodigoRegimeTributario = EnumHelper.RetornaEnum<CodigoRegimeTributario>(empresa.CRT.GetValueOrDefault((byte)1));
                // Missing rates become 0 through GetValueOrDefault. Those fields therefore hold
                // zero instead of null for every company.
                empresaEntidade.AliquotaPIS = empresa.AliquotaPIS.GetValueOrDefault();
                empresaEntidade.AliquotaCofins = empresa.AliquotaCOFINS.GetValueOrDefault();
                empresaEntidade.AliquotaPISRetencao = empresa.AliquotaPISRetencao.GetValueOrDefault();
                empresaEntidade.AliquotaCofinsRetencao = empresa.AliquotaCOFINSRetencao.GetValueOrDefault();
                // These flags are stored as numbers, and only exactly 1 gives true. Null, 0 or 2
                // all give false. The same rule applies to the IPI and freight-in-ICMS flags.
                empresaEntidade.IncluirFreteBaseCalculoPisCofins = (empresa.IncluirFreteBaseCalculoPisCofins.GetValueOrDefault() == 1);
                empresaEntidade.IncluirIPIBaseCalculoPisCofins = (empresa.IncluirIPIBaseCalculoPisCofins.GetValueOrDefault() == 1);
                // This value is copied as it comes from the query, with no default and no
                // conversion.
                empresaEntidade.IncluirDespesasAcessoriasBaseCalculoPISCofins = empresa.IncluirDespesasAcessoriasBaseCalculoPISCofins;

                empresaEntidade.AliquotaCSLL = empresa.AliquotaCSLL.GetValueOrDefault();
                empresaEntidade.AliquotaISSQN = empresa.ISSQN.GetValueOrDefault();
                empresaEntidade.AliquotaIRRF = empresa.IRRF.GetValueOrDefault();
                empresaEntidade.AliquotaINSS = empresa.INSS.GetValueOrDefault();
                // The mapping is inverted: a stored 0 or a null gives true, and any other value,
                // such as 1, gives false.
                empresaEntidade.ContribuinteIPI = empresa.ContribuinteIPI.GetValueOrDefault() == 0 ? true : false;
                empresaEntidade.OptanteROTST = empresa.OptanteROTST.GetValueOrDefault();
                empresaEntidade.AliquotaSimplesNacional = empresa.AliquotaSimplesNacional.GetValueOrDefault(0.00m);
                empresaEntidade.NaoIncluirValorFreteBaseICMS = (empresa.NaoIncluirValorFreteBaseICMS.GetValueOrDefault() == 1);
                empresaEntidade.TaxaUPF = empresa.TaxaUPF.GetValueOrDefault();
                empresaEntidade.CNAE = empresa.CNAE;
                // The state and IBGE code come from the joined city row, not from the company row.
                // A missing IBGE code becomes 0.
                empresaEntidade.Estado = empresa.Estado;
                empresaEntidade.CodCidadeIBGE = empresa.CodCidadeIBGE.GetValueOrDefault();
                empresaEntidade.DiminuirValorICMSBaseCalculoPisCofinsEntrada = empresa.DiminuirValorICMSBaseCalculoPisCofinsEntrada.GetValueOrDefault();
                empresaEntidade.DiminuirValorICMSBaseCalculoPisCofinsSaida = empresa.DiminuirValorICMSBaseCalculoPisCofinsSaida.GetValueOrDefault();
                empresaEntidade.ValorIRRFDispensadoRetencao = empresa.ValorIRRFDispensadoRetencao.GetValueOrDefault();
                empresaEntidade.ValorPisCofinsCSLLDispensadoRetencao = empresa.ValorPisCofinsCSLLDispensadoRetencao.GetValueOrDefault();
                empresaEntidade.DiminuirFCPIcmsBaseCalculoPisCofinsSaida = empresa.DiminuirFCPIcmsBaseCalculoPisCofinsSaida.GetValueOrDefault();
            }
        }

    }
}
