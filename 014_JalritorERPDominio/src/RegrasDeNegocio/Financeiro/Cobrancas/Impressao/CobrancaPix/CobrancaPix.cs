/*
 * Renders PIX charges as a printable document. Each Cobranca is mapped into an MV_CobrancaPix row
 * along with the issuing company's data, and its QR code is stored as Base64 text. The rows then
 * go to the CobrancaPix report, which GerarBytes turns into bytes. ImprimirCobranca keeps the
 * company code and bank logo in fields, and the report builder reads the company code from there.
 * A direct call to GerarBytes therefore uses whatever the last ImprimirCobranca left.
 */
using System;
using System.Collections.Generic;
using Evvavex.Util;
using Jalritor.ERP.Dominio.Relatorios.Impressao;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Impressao.CobrancaPix.ModelView;
using Jalritor.Util;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.Cobrancas.Impressao.CobrancaPix
{
    public class CobrancaPix
    {
        private DataBaseEntities _db;
        private int _codEmpresaLogo;
        private string _logoBanco;

        public CobrancaPix(DataBaseEntities db = null)
        {
            if (db != null)
                _db = db;
            else
                _db = new DataBaseEntities();
        }

        public byte[] ImprimirCobranca(Cobranca cobranca, int codEmpresa, string logoBanco)
        {
            // Wraps the single charge in a one-item list so both overloads share one mapping path.
            List<Cobranca> cobrancas = new List<Cobranca>();
            cobrancas.Add(cobranca);
            return ImprimirCobranca(cobrancas, codEmpresa, logoBanco);
        }

        public byte[] ImprimirCobranca(List<Cobranca> cobrancas, int codEmpresa, string logoBanco)
        {
            // Stored before the loop because GerarCobrancaPix reads _codEmpresaLogo later instead
            // of taking it as an argument.
            this._codEmpresaLogo = codEmpresa;
            this._logoBanco = logoBanco;
            MV_CobrancaPix MVCobrancaPix;
            List<MV_CobrancaPix> lRetorno = new List<MV_CobrancaPix>();
            // The company is looked up once and its data is repeated on every row.
            TAB_Empresas tabEmpresa = _db.TAB_Empresas.Find(codEmpresa);
            foreach (Cobranca cobranca in cobrancas)
            {
                MVCobrancaPix = new MV_CobrancaPix();
                MVCobrancaPix.CNPJEmpresa = tabEmpresa.CNPJ.CNPJ();
                MVCobrancaPix.EmailEmpresa = tabEmpresa.Email;
                MVCobrancaPix.EnderecoEmpresa = tabEmpresa.Endereco;
                MVCobrancaPix.FoneEmpresa = tabEmpresa.Telefone;
                MVCobrancaPix.NomeEmpresa = tabEmpresa.Descricao;

                // A debtor with a CNPJ is shown by CNPJ; the CPF is used only when the CNPJ is
                // null or empty.
                if (string.IsNullOrEmpty(cobranca.DevedorCNPJ))
                {
                    MVCobrancaPix.CpfCnpjDevedor = cobranca.DevedorCPF.CPF();
                }
                else
                {
                    MVCobrancaPix.CpfCnpjDevedor = cobranca.DevedorCNPJ.CNPJ();
                }
                MVCobrancaPix.DataVencimento = cobranca.DataVencimento.Date();
                // Example: logradouro "Rua A, 10", city "Curitiba" and UF "PR" give "Rua A, 10,
                // Curitiba-PR".
                MVCobrancaPix.EnderecoDevedor = cobranca.DevedorLogradouro + ", " + cobranca.DevedorCidade + "-" +
                                                cobranca.DevedorUF;
                MVCobrancaPix.FoneDevedor = cobranca.DevedorFone.Telefone();
                MVCobrancaPix.Identificador = cobranca.ID;
                MVCobrancaPix.NomeDevedor = cobranca.DevedorNome;
                MVCobrancaPix.Observacoes = cobranca.InformacoesAdicionais;
                MVCobrancaPix.Parcela = cobranca.Parcela;

                // The PIX copy-and-paste text is turned into a QR image and kept as Base64 so the
                // row can carry it as a string.
                MVCobrancaPix.QRCodePix = Convert.ToBase64String(QRCodeHelper.GerarQRCode(cobranca.PixCopiaCola, 250, 0)
                    .ToArray());
                MVCobrancaPix.TotalPagar = cobranca.Valor;

                MVCobrancaPix.LogoBanco = _logoBanco;

                lRetorno.Add(MVCobrancaPix);
            }

            return GerarBytes(lRetorno);
        }


        public byte[] GerarBytes(List<MV_CobrancaPix> cobrancaPix)
        {
            return GerarCobrancaPix(cobrancaPix)
                .GerarBytes();
        }

        private ReportViewer GerarCobrancaPix(List<MV_CobrancaPix> cobrancaPix)
        {
            ReportViewer ReportViewer = new ReportViewer();

            ReportViewer.ReportDefinition = Rec_CobrancaPix.CobrancaPix;
            ReportViewer.ReportDataSource.Add(
                new ReportDataSource("MV_CobrancaPix", cobrancaPix)
            );

            ReportViewer.CodEmpresaLogo = _codEmpresaLogo;
            ReportViewer.ModoImpressao = Util.ModoImpressao.Menu;

            return ReportViewer;
        }
    }
}
