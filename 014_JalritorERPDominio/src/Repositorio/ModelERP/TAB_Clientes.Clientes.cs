// Members of TAB_Clientes that the customer rules (RegrasDeNegocio/Clientes) read and write; the map
// leaves them to EF's conventions (a column of the same name).
using System;
using System.Collections.Generic;
using System.Linq;
using Evvavex.Util;
using Jalritor.ERP.Dominio.RegrasDeNegocio;
using Jalritor.Util;
using Jalritor.Util.UI;

namespace Jalritor.ERP.Dominio.Repositorio.ModelERP
{
    public partial class TAB_Clientes : EntidadeRN, IEntidade
    {
        /// <summary>
        /// The customer's general e-mails (TipoEmail.Geral of TAB_ClientesEmail), joined into one text.
        /// </summary>
        public string Email { get; set; }
        /// <summary>
        /// The customer's kind as stored; an edit writes it back unchanged.
        /// </summary>
        public int? Tipo { get; set; }
        public string InscricaoMunicipal { get; set; }
        public string PontoReferencia { get; set; }
        /// <summary>
        /// 0 Masculino, 1 Feminino, 2 not informed (the values of Sexo).
        /// </summary>
        public byte? Sexo { get; set; }
        public EstadoCivil? EstadoCivil { get; set; }
        /// <summary>
        /// Whether bills go to the main address; the ...Pagamento columns hold the billing address.
        /// </summary>
        public bool? UtilizarEnderecoPrincipalCobranca { get; set; }
        public string EnderecoPagamento { get; set; }
        public string EnderecoNumeroPagamento { get; set; }
        public string EnderecoComplementoPagamento { get; set; }
        public string BairroPagamento { get; set; }
        public string CEPPagamento { get; set; }
        public int? CodCidadesPagamento { get; set; }
        /// <summary>
        /// The customer's own certificate (PFX bytes and its password), used to sign its documents
        /// when AssinarDigitalmenteQuandoEmiteDocumento is set.
        /// </summary>
        public byte[] CertificadoDigital { get; set; }
        public string SenhaCertificadoDigital { get; set; }
        public bool? AssinarDigitalmenteQuandoEmiteDocumento { get; set; }
        /// <summary>
        /// When the customer was blocked (Bloqueado); cleared on unblocking.
        /// </summary>
        public DateTime? DataBloqueio { get; set; }

        /// <summary>
        /// Checks a customer being saved (a deletion is not checked here): a name; a valid CPF or
        /// CNPJ as TipoPessoa says (required when cpfObrigatorio, the consumer's document at the
        /// point of sale); outside the importer, no other customer with the same document unless the
        /// settings allow duplicates (PermiteCadastrarCNPJIEDuplicados) and, with
        /// validarExistenciaEmail, none holding one of its general e-mails; with
        /// verificarConfiguracaoTelefoneObrigatorio and the setting ObrigarClienteTelefone, a phone.
        /// The importer logs duplicates itself and saves the row anyway. validarCadastro is the
        /// customer screen's flag; no rule of the customer's own that reads it is known.
        /// </summary>
        public void Validar(TipoDeValidacao tipoDeValidacao, DataBaseEntities db, bool validarCadastro, bool verificarConfiguracaoTelefoneObrigatorio, bool cpfObrigatorio, bool validarExistenciaEmail, bool importador)
        {
            _tipoDeValidacao = tipoDeValidacao;
            _db = db;
            _inconformidades.Clear();

            if (tipoDeValidacao != TipoDeValidacao.AoExcluir)
            {
                if (string.IsNullOrWhiteSpace(Descricao))
                    _inconformidades.Add(new RegraInvalida("Informe o nome do cliente.", "Descricao"));

                bool pessoaJuridica = TipoPessoa == true;
                string documento = pessoaJuridica ? CNPJ : CPF;
                string erroDocumento = pessoaJuridica ? ValidacoesHelper.ValidaCNPJ(documento, cpfObrigatorio) : ValidacoesHelper.ValidaCPF(documento, cpfObrigatorio);
                if (!string.IsNullOrEmpty(erroDocumento))
                    _inconformidades.Add(new RegraInvalida(erroDocumento, pessoaJuridica ? "CNPJ" : "CPF"));
                else if (!importador && !string.IsNullOrWhiteSpace(documento) && !ConversorHelper.Bool(db.ConfGeral?.PermiteCadastrarCNPJIEDuplicados))
                {
                    var outro = db.TAB_Clientes
                        .Where(x => x.Cod != Cod && (pessoaJuridica ? x.CNPJ == documento && x.TipoPessoa == true : x.CPF == documento && x.TipoPessoa != true))
                        .Select(x => new { x.Cod, x.Descricao })
                        .FirstOrDefault();
                    if (outro != null)
                        _inconformidades.Add(new RegraInvalida(string.Format("{0} já cadastrado para o cliente {1} - {2}.", pessoaJuridica ? "CNPJ" : "CPF", outro.Cod, outro.Descricao), pessoaJuridica ? "CNPJ" : "CPF"));
                }

                if (validarExistenciaEmail && !importador && !string.IsNullOrWhiteSpace(Email))
                {
                    List<string> emails = Email.Replace(',', ';').Split(';').Select(x => x.Trim()).Where(x => x.Length > 0).ToList();
                    var emailOutro = db.TAB_ClientesEmail
                        .Where(x => x.CodClientes != Cod && x.Tipo == TipoEmail.Geral && emails.Contains(x.Email))
                        .Select(x => new { x.Email, x.CodClientes })
                        .FirstOrDefault();
                    if (emailOutro != null)
                        _inconformidades.Add(new RegraInvalida(string.Format("E-mail {0} já cadastrado para o cliente {1}.", emailOutro.Email, emailOutro.CodClientes), "Email"));
                }

                if (verificarConfiguracaoTelefoneObrigatorio && ConversorHelper.Bool(db.ConfGeral?.ObrigarClienteTelefone))
                {
                    // The phones of this save are tracked, not yet stored.
                    bool possuiTelefone = db.TAB_Telefones.Local.Any(x => x.TAB_Clientes == this || (x.CodCadastro == Cod && x.Tabela == "TAB_Clientes"))
                        || (Cod != 0 && db.TAB_Telefones.Any(x => x.CodCadastro == Cod && x.Tabela == "TAB_Clientes"));
                    if (!possuiTelefone)
                        _inconformidades.Add(new RegraInvalida("Informe ao menos um telefone do cliente.", "Telefones"));
                }
            }

            VerificaInconformidades();
        }
    }
}
