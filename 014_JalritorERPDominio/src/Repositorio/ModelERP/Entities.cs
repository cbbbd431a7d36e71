/*
 * Holds three Entity Framework entity classes built on EntidadeRN: yearly-monthly credit balances,
 * balances of amounts withheld at source, and card payment receipts. Each class's Validar(tipo,
 * db) stores the validation kind and the context in inherited fields, then calls the inherited
 * Validar(). The ValidarAo* overrides hold each operation's checks, which add RegraInvalida
 * entries to the inherited _inconformidades list. The two balance classes check field formats,
 * reject duplicate keys only on insert, and write an Auditoria entry through the same context. The
 * card receipt class has no checks and writes no audit entry.
 */
using Jalritor.NF_e;
using Jalritor.Util;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.ComponentModel.DataAnnotations.Schema;
using System.Data.Entity;
using System.Data.Entity.Core.Objects;
using System.Diagnostics.CodeAnalysis;
using System.Linq;
using System.Linq.Expressions;
using System.Data.Entity.Infrastructure;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util.UI;
using Evvavex.Util;
using System.Transactions;
using System.Security.Principal;
using System.Data.SqlClient;
using System.Runtime.Remoting.Messaging;
using System.Web.Http.Results;
using Newtonsoft.Json;
using System.Net.Http;
using System.Xml.Serialization;
using System.Security.Cryptography.X509Certificates;
using Evvavex.DigitalSignature;
using Jalritor.Util.Report;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    /// <summary>
    /// One credit balance per company, AnoMes, Tipo and three-digit CodigoCredito;
    /// ValidarRegistroDuplicado enforces that key when a row is inserted.
    /// </summary>
    public class TAB_EFDContribuicoesSaldosCreditos : EntidadeRN, Util.UI.IEntidade
    {
        #region Propriedades

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int? CodEmpresasMatriz { get; set; }
        /// <summary>
        /// Stored as a six-digit integer with the year first and the month last, for example
        /// 202403. ValidarCampos enforces the length and a month no higher than 12.
        /// </summary>
        public int AnoMes { get; set; }
        public TipoPISCOFINS Tipo { get; set; }
        public int CodigoCredito { get; set; }
        public decimal? ValorCredito { get; set; }
        /// <summary>
        /// ValidarCampos rejects a value above ValorCredito. If either side is null the lifted
        /// comparison is false, so no error is raised.
        /// </summary>
        public decimal? ValorCreditoUsado { get; set; }
        public decimal? ValorCreditoUsadoAnterior { get; set; }
        public decimal? ValorUsado { get; set; }
        public bool GeradoPelaApuracao { get; set; }
        public DateTime DataAlteracao { get; set; }
        public int CodUsuariosAlteracao { get; set; }

        #endregion

        #region Validacoes

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();

            string operacao = "";
            // Turns the audit action into the verb shown in the log. An insert is written as
            // "Gravou", and any other action leaves the verb empty.
            switch (auditoriaAcao)
            {
                case Auditoria.Acao.Excluiu:
                    operacao = "Excluiu";
                    break;
                case Auditoria.Acao.Alterou:
                    operacao = "Alterou";
                    break;
                case Auditoria.Acao.Incluiu:
                    operacao = "Gravou";
                    break;
            }

            // The audit entry is built on the same context passed to Validar, so it goes through
            // _db.
            var auditoria = new Auditoria(_db);
            auditoria.Gravar(auditoriaAcao,
                string.Format("{0} EFD Contribuiçoes Saldos Creditos [Cod.:{1} - Ano Mês:{2} - Tipo:{3} - C.Cred.:{4}]", operacao, Cod.ToString(), AnoMes.ToString(), Tipo, CodigoCredito),
                "EFDContribuicoesSaldosCreditos",
                Cod.ToString());
        }

        protected override void ValidarAoIncluir()
        {
            AjustaCampos();
            ValidarCampos();
            // Only an insert checks for an existing key. An update runs just the field checks, so
            // changing a key field on update is not tested against other rows.
            ValidarRegistroDuplicado();            
        }

        protected override void ValidarAoAtualizar()
        {
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustaCampos()
        {
            
        }

        private void ValidarCampos()
        {
            // A company code for which Int() yields 0 is rejected.
            if (CodEmpresasMatriz.Int() == 0)
                _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesSaldosCreditos>(x => x.CodEmpresasMatriz)));

            if (AnoMes == 0)
                _inconformidades.Add(new RegraInvalida("Período(Ano Mês) não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesSaldosCreditos>(x => x.AnoMes)));

            // For AnoMes 0 the text is "0", so this check and the check above both add an error
            // for the same value.
            if (AnoMes.ToString().Length != 6)
                _inconformidades.Add(new RegraInvalida("Ano Mês inválido!!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesSaldosCreditos>(x => x.AnoMes)));

            // The length test guards the substring, so it never reads past the end. For 202413 the
            // last two digits, 13, exceed 12 and are rejected; a month of 00 is above nothing and
            // passes.
            if (AnoMes.ToString().Length == 6 && TextoHelper.Substring(AnoMes.ToString(), 4, 2).Int() > 12)
                _inconformidades.Add(new RegraInvalida("Mês inválido!!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesSaldosCreditos>(x => x.AnoMes)));

            if (string.IsNullOrEmpty(CodigoCredito.ToString()))
                _inconformidades.Add(new RegraInvalida("Código do Crédito não informado!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesSaldosCreditos>(x => x.CodigoCredito)));

            // The code needs exactly three characters: 101 passes, while 99 or 0 fails.
            if (CodigoCredito.ToString().Length != 3)
                _inconformidades.Add(new RegraInvalida("Código do Crédito inválido!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesSaldosCreditos>(x => x.CodigoCredito)));

            if (ValorCreditoUsado > ValorCredito)
                _inconformidades.Add(new RegraInvalida("Valor do Crédito já Usado não pode ser superior ao valor do Crédito Inicial!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesSaldosCreditos>(x => x.ValorCreditoUsado)));            
        }

        private void ValidarRegistroDuplicado()
        {
            // A zero period is already reported by ValidarCampos, so the database lookup is
            // skipped.
            if (AnoMes > 0)
            {
                // Collects the Cod of every row of this type that is marked Deleted but not yet
                // saved. This way, deleting a row and inserting one with the same key in one unit
                // of work does not count as a duplicate.
                List<int> codigosExcluir = _db.ChangeTracker.Entries().Where(entry => entry.State == EntityState.Deleted && entry.Entity.GetType() == typeof(TAB_EFDContribuicoesSaldosCreditos)).Select(entry => ((TAB_EFDContribuicoesSaldosCreditos)entry.Entity).Cod).ToList();

                // The new entity is not in the table yet, so it cannot match itself. Any saved row
                // with the same company, period, Tipo and credit code that is not pending deletion
                // raises the error, which is attached to AnoMes.
                if (_db.TAB_EFDContribuicoesSaldosCreditos.Where(x => x.CodEmpresasMatriz == CodEmpresasMatriz && x.AnoMes==AnoMes && x.Tipo == Tipo && x.CodigoCredito.Equals(CodigoCredito) && !codigosExcluir.Contains(x.Cod)).Count() > 0)
                    _inconformidades.Add(new RegraInvalida("Já existe um lançamento para Empresa, período(Ano Mês) e Código do Crédito informado!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesSaldosCreditos>(x => x.AnoMes)));
            }
        }

        #endregion

    }

    /// <summary>
    /// One withheld-at-source balance per company, AnoMes, Tipo and two-character
    /// IndicadorNaturezaRetencao; the key is checked only on insert.
    /// </summary>
    public class TAB_EFDContribuicoesSaldosValoresRetidosFonte : EntidadeRN, Util.UI.IEntidade
    {
        #region Propriedades

        [DatabaseGenerated(DatabaseGeneratedOption.Identity)]
        public int Cod { get; set; }
        public int? CodEmpresasMatriz { get; set; }
        public int AnoMes { get; set; }        
        public TipoPISCOFINS Tipo { get; set; }
        public string IndicadorNaturezaRetencao { get; set; }
        public decimal? ValorTotalRetencao { get; set; }
        public decimal? ValorRetencaoDeduzida { get; set; }
        public decimal? ValorRetencaoPedidoRestituicao { get; set; }
        public decimal? ValorRetencaoDeclaracaoCompensacao { get; set; }
        public decimal? ValorSaldoRetencao { get; set; }

        #endregion

        #region Validacoes

        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();

            var auditoria = new Auditoria(_db);
            // Only deletion gets its own verb here; both insert and update are logged as "Gravou".
            // Unlike the credit balance class, the company code is part of the message.
            auditoria.Gravar(auditoriaAcao,
                string.Format("{0} EFD Contribuiçoes Saldos Valores Retido Fonte [Cod.:{1} - Emp.:{2} Ano Mês:{3} - Tipo:{4}]", 
                    auditoriaAcao == Auditoria.Acao.Excluiu ? "Excluiu" : "Gravou", Cod.ToString(), CodEmpresasMatriz.ToString(), AnoMes.ToString(), Tipo),                
                "EFDContribuicoesSaldosValoresRetidosFonte",
                Cod.ToString());
        }

        protected override void ValidarAoIncluir()
        {
            AjustaCampos();
            ValidarCampos();
            ValidarRegistroDuplicado();
        }

        protected override void ValidarAoAtualizar()
        {
            // No duplicate check on update, just as in the credit balance class.
            AjustaCampos();
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void AjustaCampos()
        {
          
        }

        private void ValidarCampos()
        {
            if(CodEmpresasMatriz.Int() ==0)
                _inconformidades.Add(new RegraInvalida("Empresa não informada.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesSaldosValoresRetidosFonte>(x => x.CodEmpresasMatriz)));

            if (AnoMes == 0)
                _inconformidades.Add(new RegraInvalida("Período(Ano Mês) não informado.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesSaldosValoresRetidosFonte>(x => x.AnoMes)));

            if (AnoMes.ToString().Length != 6)
                _inconformidades.Add(new RegraInvalida("Ano Mês inválido!!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesSaldosValoresRetidosFonte>(x => x.AnoMes)));

            // Same month rule as the credit balance class: 202412 passes and 202415 is rejected.
            if (AnoMes.ToString().Length == 6 && TextoHelper.Substring(AnoMes.ToString(), 4, 2).Int() > 12)
                _inconformidades.Add(new RegraInvalida("Mês inválido!!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesSaldosValoresRetidosFonte>(x => x.AnoMes)));

            // A null or empty indicator also fails the length check below, because null is read as
            // "", whose length 0 is not 2, so it gets two errors.
            if (string.IsNullOrEmpty(IndicadorNaturezaRetencao))
                _inconformidades.Add(new RegraInvalida("Indicador de Natureza não informado!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesSaldosValoresRetidosFonte>(x => x.IndicadorNaturezaRetencao)));

            // "01" passes; "1" or "001" fails.
            if ((IndicadorNaturezaRetencao ?? "").Length != 2)
                _inconformidades.Add(new RegraInvalida("Indicador de Natureza inválido!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesSaldosValoresRetidosFonte>(x => x.IndicadorNaturezaRetencao)));

        }

        private void ValidarRegistroDuplicado()
        {
            if (AnoMes > 0)
            {
                // Rows of this type that are marked Deleted in the change tracker are left out of
                // the duplicate count, just as in the credit balance class.
                List<int> codigosExcluir = _db.ChangeTracker.Entries().Where(entry => entry.State == EntityState.Deleted && entry.Entity.GetType() == typeof(TAB_EFDContribuicoesSaldosValoresRetidosFonte)).Select(entry => ((TAB_EFDContribuicoesSaldosValoresRetidosFonte)entry.Entity).Cod).ToList();
                // The indicator is compared by Equals inside the query, so the database performs
                // the match.
                if (_db.TAB_EFDContribuicoesSaldosValoresRetidosFonte.Where(x => x.CodEmpresasMatriz == CodEmpresasMatriz && x.AnoMes == AnoMes && x.Tipo == Tipo &&  x.IndicadorNaturezaRetencao.Equals(IndicadorNaturezaRetencao) && !codigosExcluir.Contains(x.Cod)).Count() > 0)
                    _inconformidades.Add(new RegraInvalida("Já existe um lançamento para a Empresa, período(Ano Mês) e Indicador de Natureza informado!.", ReflectionHelper.RecuperaNomeDaPropriedade<TAB_EFDContribuicoesSaldosValoresRetidosFonte>(x => x.AnoMes)));
            }
        }

        #endregion     
        
    }

    /// <summary>
    /// Card payment receipt linked to company, client, user and, optionally, a card brand, with TEF
    /// and POS transaction data kept as plain fields.
    /// </summary>
    public class TAB_FinanceiroRecibosPagamentosCartao : EntidadeRN, Util.UI.IEntidade
    {
        #region Propriedade

        public int Cod { get; set; }
        public int CodEmpresas { get; set; }
        public int CodClientes { get; set; }
        public int CodUsuarios { get; set; }
        public int? CodBandeirasCartao { get; set; }        
        public byte Tipo { get; set; }
        public decimal Valor { get; set; }
        public decimal? ValorPagamento { get; set; }
        public byte? Sequencia { get; set; }
        public DateTime? DataVencimento { get; set; }

        public byte TotalParcelasCartao { get; set; }
        public decimal ValorTotalParcelamento { get; set; }
        public byte ParcelaCartao { get; set; }
        public string DescricaoTipoCartao { get; set; }
        public string ObservacaoHistorico { get; set; }
        public string DescricaoBandeira { get; set; }        
        public bool? TransacaoTEF { get; set; }
        public bool? TransacaoPOS { get; set; }
        public bool? TEFConfirmado { get; set; }
        public string IDTransacaoCartao { get; set; }
        public string NSUCartao { get; set; }
        public string CodigoFinalizacaoTransacaoCartao { get; set; }
        public string TEFRedeAdquirente { get; set; }
        public DateTime? TEFDataTransacao { get; set; }
        public string TEFHoraTransacao { get; set; }
        public string TEFComprovanteCartaoCliente { get; set; }
        public string TEFComprovanteCartaoEstabelecimento { get; set; }

        #endregion

        #region Propriedades vinculadas

        /// <summary>
        /// Virtual navigation properties, so Entity Framework can load the related company, client,
        /// user and brand rows.
        /// </summary>
        public virtual TAB_Empresas TAB_Empresas { get; set; }
        public virtual TAB_Clientes TAB_Clientes { get; set; }
        public virtual TAB_Usuarios TAB_Usuarios { get; set; }        
        public virtual TAB_BandeirasCartao TAB_BandeirasCartao { get; set; }

        #endregion

        #region Validacoes

        /// <summary>
        /// Unlike the two balance classes, this method writes no Auditoria entry after validating.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            Validar();
        }

        /// <summary>
        /// Insert and update both call ValidarCampos, which adds no error, so neither operation
        /// rejects any receipt.
        /// </summary>
        protected override void ValidarAoIncluir()
        {
            ValidarCampos();
        }

        protected override void ValidarAoAtualizar()
        {
            ValidarCampos();
        }

        protected override void ValidarAoCancelar()
        {
        }

        protected override void ValidarAoExcluir()
        {
        }

        private void ValidarCampos()
        {
        }

        #endregion


    }


}
