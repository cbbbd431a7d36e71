/*
 * Loads prescriptions to send to a state agrochemical system and fills in their recommendations.
 * CarregaReceitas reads each prescription with its company, customer, ART technician, application
 * place and property in one query. It builds each Receita with the values the system expects,
 * falling back where a field is blank. CarregaRecomendacoes then reads the recommendations of
 * those prescriptions, with the codes this integration kind (_tipoIntegracao) gives to product,
 * packaging, culture, diagnosis, units and application type. It appends them to each Receita's
 * Diagnosticos.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Jalritor.Integracoes.Agrotoxicos.Entidades;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Receitas
{
    public partial class IntegrarReceitas
    {
        /// <summary>
        /// The prescriptions to send, as the state system reads them: the number (the
        /// prescription's code when it has none), the ART and the technician (CPF, name, city's
        /// IBGE code), the customer, the place of application (its integration code for this
        /// system, the property's inscription, CEP and city), the issuing company and whether it
        /// is cancelled or already integrated.
        /// </summary>
        private List<Receita> CarregaReceitas(List<int> codReceitas)
        {
            // Every join is a left join, so a prescription whose company, customer, ART, place,
            // inscription or cities are missing still loads, with those fields null. Only
            // prescriptions in the list are read, ordered by code.
            var dados = (from ra in _db.agrotoxico_TAB_ReceitaAgronomica
                         from emp in _db.TAB_Empresas.Where(x => x.Cod == ra.CodEmpresas).DefaultIfEmpty()
                         from cli in _db.TAB_Clientes.Where(x => x.Cod == ra.CodClientes).DefaultIfEmpty()
                         from art in _db.agrotoxico_TAB_ART.Where(x => x.Cod == ra.CodArt).DefaultIfEmpty()
                         from cidArt in _db.TAB_Cidades.Where(x => x.Cod == art.CodCidades).DefaultIfEmpty()
                         from loc in _db.TAB_ClientesLocaisAplicacao.Where(x => x.Cod == ra.CodClientesLocaisAplicacao).DefaultIfEmpty()
                         from ins in _db.TAB_ClientesInscricoes.Where(x => x.Cod == ra.CodClientesInscricoes).DefaultIfEmpty()
                         from cidIns in _db.TAB_Cidades.Where(x => x.Cod == ins.CodCidades).DefaultIfEmpty()
                         where codReceitas.Contains(ra.Cod)
                         orderby ra.Cod
                         select new
                         {
                             // Integrado is cast to bool?, so a prescription with no send record
                             // for this integration kind reads as null, which later becomes false.
                             ra.Cod,
                             ra.NumeroReceita,
                             ra.NumeroArt,
                             ra.DataEmissao,
                             ra.Situacao,
                             CPFTecnico = art.CPF,
                             NomeTecnico = art.Descricao,
                             IBGETecnico = cidArt.CodCidadeIBGE,
                             PessoaJuridica = cli.TipoPessoa ?? false,
                             cli.CNPJ,
                             cli.CPF,
                             Cliente = cli.Descricao,
                             Local = loc.Descricao,
                             TipoIntegracaoLocal = loc.TipoIntegracao,
                             CodigoIntegracaoLocal = loc.CodigoIntegracao,
                             ins.CEP,
                             ins.Inscricao,
                             Propriedade = ins.Descricao,
                             IBGEPropriedade = cidIns.CodCidadeIBGE,
                             CNPJEmpresa = emp.CNPJ,
                             emp.RazaoSocial,
                             Empresa = emp.Descricao,
                             Integrado = _db.agrotoxico_TAB_ReceitaAgronomicaIntegracoes.Where(x => x.CodReceitaAgronomica == ra.Cod && x.TipoIntegracao == _tipoIntegracao).Select(x => (bool?)x.Integrado).FirstOrDefault()
                         }).ToList();

            // A blank NumeroReceita makes the code the number sent: prescription 57 without a
            // number goes as "57". A missing emission date becomes today, and a blank RazaoSocial
            // falls back to the company's description. The place's code is sent only when the
            // place is registered for this same integration kind, else 0. A missing property city
            // leaves IBGELocalAplicacao null.
            return dados.Select(x => new Receita
            {
                CodReceitaAgronomica = x.Cod,
                NumeroReceita = x.NumeroReceita,
                NumeroReceitaIntegracao = string.IsNullOrWhiteSpace(x.NumeroReceita) ? x.Cod.ToString() : x.NumeroReceita,
                NumeroARTTRT = x.NumeroArt,
                CPFTecnico = SomenteNumeros(x.CPFTecnico),
                NomeTecnico = x.NomeTecnico,
                CodigoIBGEMunicipioTecnico = x.IBGETecnico ?? 0,
                DataEmissao = x.DataEmissao ?? DateTime.Today,
                CPFCNPJCliente = SomenteNumeros(x.PessoaJuridica ? x.CNPJ : x.CPF),
                NomeCliente = x.Cliente,
                LocalAplicacao = x.Local,
                CodigoIntegracaoLocalAplicacao = x.TipoIntegracaoLocal == _tipoIntegracao ? x.CodigoIntegracaoLocal ?? 0 : 0,
                CepLocalAplicacao = SomenteNumeros(x.CEP),
                IELocalAplicacao = x.Inscricao,
                NomePropriedadeLocalAplicacao = x.Propriedade,
                IBGELocalAplicacao = x.IBGEPropriedade?.ToString(),
                CNPJEmpresa = SomenteNumeros(x.CNPJEmpresa),
                RazaoSocialEmpresa = string.IsNullOrWhiteSpace(x.RazaoSocial) ? x.Empresa : x.RazaoSocial,
                Cancelada = x.Situacao == "C",
                Integrada = x.Integrado ?? false
            }).ToList();
        }

        /// <summary>
        /// Each prescription's recommendations, one diagnosis each: the product, culture,
        /// diagnosis, units of area and dosage and application type by their codes for this
        /// system; the quantity (in packages through the product's volume converter), area, dose
        /// and the technical recipe's interval, time, orientation and way of application.
        /// </summary>
        private void CarregaRecomendacoes(ref List<Receita> receitas)
        {
            // The list is changed by appending to each prescription's Diagnosticos; the reference
            // is not replaced.
            var codReceitas = receitas.Select(x => x.CodReceitaAgronomica).ToList();
            // The integration kind is copied into a local that every code lookup below compares
            // against.
            var tipo = _tipoIntegracao;
            // The diagnosis link and the diagnosis are inner joins, so a recommendation without
            // them is not loaded. The technical recipe and the product are left joins. Rows come
            // in recommendation order, and each prescription keeps that order.
            var recomendacoes = (from rec in _db.agrotoxico_TAB_ReceitaAgronomicaRecomendacoes
                                 join rd in _db.agrotoxico_TAB_ReceitaDiagnosticos on rec.CodReceitaDiagnosticos equals rd.Cod
                                 join diag in _db.agrotoxico_TAB_Diagnosticos on rd.CodDiagnosticos equals diag.Cod
                                 from rc in _db.agrotoxico_TAB_Receita.Where(x => x.Cod == rd.CodReceita).DefaultIfEmpty()
                                 from prod in _db.TAB_Produtos.Where(x => x.Cod == rec.CodProdutos).DefaultIfEmpty()
                                 where codReceitas.Contains(rec.CodReceitaAgronomica)
                                 orderby rec.Cod
                                 select new
                                 {
                                     // Each code is the first matching registration for this
                                     // integration kind. Product and application type are cast to
                                     // int?, so a missing one reads null and is sent as 0, and a
                                     // missing packaging code is sent as a null string. Dosagem
                                     // takes the recommendation's dose, else the diagnosis link's.
                                     // Epoca takes the link's time, else the recipe's. A product
                                     // without a converter passes 0 here, unlike note items, which
                                     // get 1.
                                     rec.CodReceitaAgronomica,
                                     CodigoProduto = _db.TAB_ProdutosAgrotoxicosIntegracoes.Where(x => x.CodProdutos == rec.CodProdutos && x.TipoIntegracao == tipo).Select(x => (int?)x.CodigoIntegracao).FirstOrDefault(),
                                     CodigoEmbalagem = _db.TAB_ProdutosAgrotoxicosIntegracoes.Where(x => x.CodProdutos == rec.CodProdutos && x.TipoIntegracao == tipo).Select(x => x.CodigoVolumeEmbalagem).FirstOrDefault(),
                                     CodigoCultura = _db.TAB_CulturasIntegracoes.Where(x => x.CodCulturas == rc.CodCulturas && x.TipoIntegracao == tipo).Select(x => x.CodigoIntegracao).FirstOrDefault(),
                                     CodigoDiagnostico = _db.agrotoxico_TAB_DiagnosticosIntegracoes.Where(x => x.CodDiagnosticos == rd.CodDiagnosticos && x.TipoIntegracao == tipo).Select(x => x.CodigoIntegracao).FirstOrDefault(),
                                     CodigoAreaTratar = _db.agrotoxico_TAB_UnidadesMedidasIntegracoes.Where(x => x.CodUnidadesMedidas == rd.CodUnidadesMedidasAreaTratar && x.TipoIntegracao == tipo).Select(x => x.CodigoIntegracao).FirstOrDefault(),
                                     CodigoDosagem = _db.agrotoxico_TAB_UnidadesMedidasIntegracoes.Where(x => x.CodUnidadesMedidas == rd.CodUnidadesMedidasDosagem && x.TipoIntegracao == tipo).Select(x => x.CodigoIntegracao).FirstOrDefault(),
                                     CodigoTipoAplicacao = _db.agrotoxico_TAB_TiposAplicacaoAgrotoxicosIntegracoes.Where(x => x.CodTiposAplicacaoAgrotoxicos == rc.CodTiposAplicacaoAgrotoxicos && x.TipoIntegracao == tipo).Select(x => (int?)x.CodigoIntegracao).FirstOrDefault(),
                                     Quantidade = rec.Quantidade ?? 0,
                                     AreaTratar = rec.AreaTratar ?? 0,
                                     Dosagem = rec.Dosagem ?? rd.Dosagem,
                                     rc.IntervaloSeguranca,
                                     Diagnostico = diag.Descricao,
                                     Epoca = rd.Epoca ?? rc.Epoca,
                                     rc.Toxidade,
                                     rc.Orientacao,
                                     rc.ModalidadeAplicacao,
                                     prod.RegistroMinisterio,
                                     Conversor = prod.ConversorUnidadeVolumeEmbalagem ?? 0
                                 }).ToList();

            // Recommendations are matched to prescriptions in memory. A prescription with none
            // keeps its Diagnosticos unchanged.
            foreach (var receita in receitas)
            {
                // The recipe's toxicity goes as the precaution text, and the product's ministry
                // registration as RegistroMAPA.
                receita.Diagnosticos.AddRange(recomendacoes.Where(x => x.CodReceitaAgronomica == receita.CodReceitaAgronomica).Select(x => new ReceitaDiagnosticos
                {
                    CodReceitaAgronomica = x.CodReceitaAgronomica,
                    CodigoIntegracaoProduto = x.CodigoProduto ?? 0,
                    CodigoIntegracaoUnidadeEmbalagem = x.CodigoEmbalagem?.ToString(),
                    CodigoIntegracaoCultura = x.CodigoCultura,
                    CodigoIntegracaoDiagnostico = x.CodigoDiagnostico,
                    CodigoIntegracaoUnidadeAreaTratar = x.CodigoAreaTratar,
                    CodigoIntegracaoUnidadeDosagem = x.CodigoDosagem,
                    CodigoIntegracaoTipoAplicacao = x.CodigoTipoAplicacao ?? 0,
                    Quantidade = x.Quantidade,
                    ConversorUnidadeVolumeEmbalagem = x.Conversor,
                    AreaTratar = x.AreaTratar,
                    Dosagem = x.Dosagem,
                    IntervaloSeguranca = x.IntervaloSeguranca,
                    Diagnostico = x.Diagnostico,
                    EpocaAplicacao = x.Epoca,
                    Precaucao = x.Toxidade,
                    Orientacao = x.Orientacao,
                    ModoAplicacao = x.ModalidadeAplicacao,
                    RegistroMAPA = x.RegistroMinisterio
                }));
            }
        }

        /// <summary>
        /// Same digit filter as the notes loader: "123.456-78" gives "12345678", and null gives an
        /// empty string.
        /// </summary>
        private static string SomenteNumeros(string texto)
        {
            return new string((texto ?? "").Where(char.IsDigit).ToArray());
        }
    }
}
