/*
 * Looks up localities through the agrochemical integration client, either by the ERP's city code
 * or by a CPF/CNPJ. Both overloads load the integration configuration for the type stored at
 * construction, with no company or technician. They then call RetornaLocalidades on a new
 * Agrotoxicos client. The city overload first turns the internal city code into its IBGE code.
 * Every failure, including the validation errors raised here, is thrown again as a
 * RegraDeNegocioException.
 */
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Agrotoxicos.Enumerados;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Integracoes.Agrotoxicos.Entidades;
using Jalritor.Util;
using Jalritor.Util.UI.Mensagens.Exception;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.IntegracaoAgrotoxicos.Localidades
{
    public class IntegrarLocalidades
    {
        private DataBaseEntities _db;
        private Agrotoxicos.Enumerados.TipoIntegracao _tipoIntegracao;

        public IntegrarLocalidades(DataBaseEntities db, Agrotoxicos.Enumerados.TipoIntegracao tipoIntegracao)
        {
            // With a null context the class creates its own DataBaseEntities, so callers may pass
            // null.
            if (db == null)
                _db = new DataBaseEntities();
            else
                _db = db;

            _tipoIntegracao = tipoIntegracao;
        }

        public List<Localidade> RetornaLocalidades(int codCidades)
        {
            try
            {
                Configuracoes configuracoes = ConfiguracoesHelper.CarregaConfiguracoes(_db, _tipoIntegracao, null, null);

                //CodCidadeIBGE
                var codMunicipioIBGE = _db.TAB_Cidades.Where(x => x.Cod == codCidades).Select(x => x.CodCidadeIBGE).FirstOrDefault() ?? 0;
                // The ?? 0 maps both a missing TAB_Cidades row and a city without an IBGE code to
                // 0, and both are rejected here. For example, a codCidades with no matching row
                // gives FirstOrDefault null, which becomes 0 and throws.
                if (codMunicipioIBGE == 0)
                    throw new Exception("Município não encontrado, para fazer consultar as localidades.");

                // The document argument is empty because this lookup is by municipality only.
                return new Jalritor.Integracoes.Agrotoxicos.Agrotoxicos(configuracoes).RetornaLocalidades(codMunicipioIBGE, "");
            }
            catch (Exception ex)
            {
                // Only the message and the caught exception's own InnerException are kept, so the
                // caught exception and its stack trace are not chained.
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }

        public List<Localidade> RetornaLocalidades(string CPFCNPJ)
        {
            try
            {
                // Null, empty and whitespace-only documents are all rejected before any
                // configuration or client call.
                if (string.IsNullOrWhiteSpace(CPFCNPJ))
                    throw new Exception("Para consultar a localidade é necessário informar um CPF ou CNPJ.");

                Configuracoes configuracoes = ConfiguracoesHelper.CarregaConfiguracoes(_db, _tipoIntegracao, null, null);

                // Municipality code 0 is passed because this lookup goes by the document alone.
                return new Jalritor.Integracoes.Agrotoxicos.Agrotoxicos(configuracoes).RetornaLocalidades(0, CPFCNPJ);
            }
            catch (Exception ex)
            {
                throw new RegraDeNegocioException(ex.Message, ex.InnerException);
            }
        }
    }
}
