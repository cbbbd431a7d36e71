/*
 * Validates a seed additive term tied to a company (CodEmpresas) and a product. The term refers
 * either to a term of conformity or to a certificate, and the class holds its lots. Validar stores
 * the validation type and context, then runs the inherited Validar(). Insert and update each run
 * three checks in a fixed order: the field checks, the numbering lookup and the duplicate query.
 * The field checks stop at their first problem, so they add at most one message. The numbering and
 * duplicate checks still run afterwards and can add their own messages. Cancel and delete add no
 * checks.
 */
using Evvavex.Serialization;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Sementes;
using Jalritor.ERP.Dominio.RegrasDeNegocio.NumeracaoDocumentos;
using Jalritor.Util;
using Jalritor.Util.UI;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Linq.Expressions;


namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public class TAB_SementesTermoAditivo : EntidadeRN, IEntidade
    {

        #region Validar
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            // _db must be set before the inherited Validar() runs, since two of the checks query
            // it.
            this._tipoDeValidacao = tipoDeValidacao;
            this._db = db;
            this.Validar();
        }

        protected override void ValidarAoIncluir()
        {
            this.ValidarCampos();
            this.ValidarAnoTermo();
            this.ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            this.ValidarCampos();
            this.ValidarAnoTermo();
            this.ValidarRegistroDuplicado();
        }

        protected override void ValidarAoCancelar() { }

        protected override void ValidarAoExcluir() { }


        /// <summary>
        /// Checks run as a chain: CodEmpresas, then CodProdutos, then the fields of the chosen term
        /// type, then the fields common to both. The first failure records one RegraInvalida and
        /// returns.
        /// </summary>
        private void ValidarCampos()
        {
            if (CodEmpresas == 0)
            {
                _inconformidades.Add(new RegraInvalida("É necessario filtrar um Produtor/Reembalador.\u00A0Selecione um Produtor/Reembalador para continuar.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivo>(x => x.CodEmpresas)));
            }
            else if (CodProdutos == 0)
            {
                _inconformidades.Add(new RegraInvalida("É necessario filtrar um Produto.\u00A0Selecione um Produto para continuar.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivo>(x => x.CodProdutos)));
            }
            else
            {
                // A conformity term requires the term number, year and date. Any other
                // TipoTermoAditivo value requires a certificate number and date instead.
                if (TipoTermoAditivo == TipoTermoAditivo.AoTermoConformidade)
                {
                    // GetValueOrDefault turns a null NumeroTermo into 0, so null and 0 both fail.
                    if (NumeroTermo.GetValueOrDefault() == 0) { _inconformidades.Add(new RegraInvalida("Número Termo não informado. Insira um Número Termo para continuar.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivo>(x => x.NumeroTermo))); return; }
                    if (AnoTermo == 0) { _inconformidades.Add(new RegraInvalida("Ano Termo não informado. Insira um Ano Termo para continuar.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivo>(x => x.AnoTermo))); return; }
                    // The year's text from ConversorHelper.String must be exactly four characters
                    // long, so a value shown as 2010 passes while 210 or 20100 fail.
                    if (ConversorHelper.String(AnoTermo).Length < 4 || ConversorHelper.String(AnoTermo).Length > 4) { _inconformidades.Add(new RegraInvalida("Formato do Ano Termo inválido. Insira o Ano no formato AAAA (ex: 2010).", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivo>(x => x.AnoTermo))); return; }
                    // A date left empty or still holding the default 01/01/0001 counts as not filled in.
                    if (DataTermo.GetValueOrDefault() == DateTime.Parse("01/01/0001")) { _inconformidades.Add(new RegraInvalida("Data Termo inválido. Insira uma Data Termo para continuar.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivo>(x => x.DataTermo))); return; }
                }
                else
                {
                    // Null, empty and whitespace-only certificates are all rejected here.
                    if (String.IsNullOrWhiteSpace(Certificado))
                    {
                        _inconformidades.Add(new RegraInvalida("Número Certificado não informado. Insira um Número Certificado para continuar.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivo>(x => x.Certificado))); return;
                    }
                    else if (Certificado.Length > 30)
                    {
                        // A certificate of exactly 30 characters is still accepted.
                        _inconformidades.Add(new RegraInvalida("Certificado inválido, o campo excede 30 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivo>(x => x.Certificado)));
                        return;
                    }
                    // The certificate date follows the same empty-or-default rule as DataTermo.
                    if (DataCertificado.GetValueOrDefault() == DateTime.Parse("01/01/0001")) { _inconformidades.Add(new RegraInvalida("Data Certificado inválido. Insira uma Data Certificado para continuar.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivo>(x => x.DataCertificado))); return; }
                }
                // From here the checks apply to both term types.
                if (CodTecnicoResponsavel == 0) { _inconformidades.Add(new RegraInvalida("Técnico Responsável inválido.\u00A0Selecione um Técnico Responsável para continuar.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivo>(x => x.CodTecnicoResponsavel))); return; }
                // Values of 1,000,000 and above are rejected.
                if (NumeroAditivo >= 1000000) { _inconformidades.Add(new RegraInvalida("O Número\u00A0máximo\u00A0é 1.000.000.\u00A0Não\u00A0é\u00A0possível\u00A0gravar.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivo>(x => x.NumeroAditivo))); return; }
                // AnoAditivo is a plain int, so its text form must have exactly four characters,
                // as in 2010. A value of 0 fails this check.
                if (ConversorHelper.String(AnoAditivo).Length < 4 || ConversorHelper.String(AnoAditivo).Length > 4) { _inconformidades.Add(new RegraInvalida("Formato do Ano Aditivo:  inválido. Insira o Ano no formato AAAA (ex: 2010).", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivo>(x => x.AnoAditivo))); return; }
                // The String.Empty default lets this Length check run on a new instance. Up to 10
                // characters pass.
                if (SafraSementesImpressao.Length > 10) { _inconformidades.Add(new RegraInvalida("O campo Safra Sementes Impressão não dever ser maior que 10 caracteres.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivo>(x => x.SafraSementesImpressao))); return; }
            }
        }
        /// <summary>
        /// Requires at least one TAB_NumeracaoDocumentos row for this company and AnoAditivo with
        /// type TAB_SementesTermoAditivo_NumeroTermo, and the message otherwise points at
        /// NumeroAditivo. ToList() reads every numbering row first, so the Where filter runs in
        /// memory.
        /// </summary>
        private void ValidarAnoTermo()
        {
            var lstNumeracaoDocumentos = _db.TAB_NumeracaoDocumentos
                   .ToList()
                   .Where(nd => nd.Ano == AnoAditivo && nd.CodEmpresas == CodEmpresas && nd.TipoDocumento == TipoNumeracaoDocumento.TAB_SementesTermoAditivo_NumeroTermo);

            if (lstNumeracaoDocumentos.Count() == 0)
                _inconformidades.Add(new RegraInvalida("Numeração inválida, digite um ano que possua numeração cadastrada, ou cadastre para esse ano a numeração", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivo>(x => x.NumeroAditivo)));
        }
        private void ValidarRegistroDuplicado()
        {
            // An additive number may be used once per company and AnoAditivo. The record's own Cod
            // is excluded so an update does not count itself, and the Count runs as a single
            // query.
            var registroDuplicado = (from c in _db.TAB_SementesTermoAditivo
                                     where
                                         c.Cod != Cod &&
                                         c.NumeroAditivo == NumeroAditivo &&
                                         c.CodEmpresas == CodEmpresas &&
                                         c.AnoAditivo == AnoAditivo
                                     select c).Count();

            if (registroDuplicado > 0)
            {
                this._inconformidades.Add(
                    new RegraInvalida(
                        "Para emitir, faça a manutenção, pois já há um termo gravado com a mesma numeração.",
                        ReflectionHelper.RecuperaNomeDaPropriedade<TAB_SementesTermoAditivo>(x => x.NumeroAditivo)
                        ));
            }
        }
        #endregion

        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodProdutos { get; set; }
        public byte[] Arquivo { get; set; }
        public TipoAditivo TipoAditivo { get; set; }
        public IdentificacaoEmpresa IdentificacaoEmpresa { get; set; }
        /// <summary>
        /// These string defaults keep the text fields non-null on a freshly built instance.
        /// </summary>
        public string InformacoesTratamento { get; set; } = String.Empty;
        public TipoTermoAditivo TipoTermoAditivo { get; set; }
        public int? NumeroTermo { get; set; }
        public int? AnoTermo { get; set; }
        public DateTime? DataTermo { get; set; }
        public string Certificado { get; set; } = string.Empty;
        public DateTime? DataCertificado { get; set; }
        public string SafraSementesImpressao { get; set; } = String.Empty;
        public string Observacao { get; set; } = String.Empty;
        public int CodTecnicoResponsavel { get; set; }
        public int AnoAditivo { get; set; }
        public int NumeroAditivo { get; set; }

        /// <summary>
        /// Starts the lots as an empty HashSet so lots can be added to a new term without a null
        /// check.
        /// </summary>
        public TAB_SementesTermoAditivo()
        {
            this.TAB_SementesTermoAditivoLotes = new HashSet<TAB_SementesTermoAditivoLotes>();
        }

        public virtual ICollection<TAB_SementesTermoAditivoLotes> TAB_SementesTermoAditivoLotes { get; set; }
        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_Produtos TAB_Produtos { get; set; }
    }

}
