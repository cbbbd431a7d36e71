using Evvavex.Util;
using System;
using System.ComponentModel;
using System.Linq;
using Jalritor.ERP.Dominio.Repositorio;
using Jalritor.Util.UI.Mensagens.Exception;
using Jalritor.ERP.Dominio.Repositorio.ModelERP;
using Jalritor.Util.UI.Email;
using static Jalritor.ERP.Dominio.RegrasDeNegocio.Email.Email;
using Jalritor.ERP.Dominio.RegrasDeNegocio.Financeiro.FinanceiroDRE;

namespace Jalritor.ERP.Dominio.RegrasDeNegocio.Usuario
{
    public partial class Permissao
    {

        #region [ Construtor ]

        private DataBaseEntities _db;

        public Permissao(DataBaseEntities db)
        {
            // When no context is passed, the class creates its own.
            _db = (db ?? new DataBaseEntities());
        }

        #endregion

        #region [ Funções ]

        /// <summary>
        /// Consulta as permissões do usuário, considerando o usuário e seus grupos
        /// </summary>
        /// <param name="codUsuario"></param>
        internal TAB_UsuariosPermissoes CarregaPermissao(int codUsuario)
        {
            // This holds the user's own rows plus the rows of every group the user belongs to. It
            // is loaded once, so the per-property comparison runs in memory.
            var lista = (from perU in _db.TAB_UsuariosPermissoes
                         where perU.CodUsuarios == codUsuario
                         select perU).
                         Concat(from perG
                                    in _db.TAB_UsuariosPermissoes
                                join ugu
                                    in _db.TAB_UsuariosGruposUsuarios
                                        on perG.CodUsuariosGrupos equals ugu.CodUsuariosGrupos
                                where ugu.CodUsuarios == codUsuario
                                select perG).
                         ToList();

            //FILTRA A ÚLTIMA POSIÇÃO PREENCHIDA
            TAB_UsuariosPermissoes permissao = new TAB_UsuariosPermissoes();

            foreach (PropertyDescriptor prop in TypeDescriptor.GetProperties(typeof(TAB_UsuariosPermissoes)))
            {
                // Properties whose values cannot be compared or set throw here and are skipped, so
                // they keep the default of the new object.
                try
                {
                    // Sorting each property descending keeps the highest value among the user row
                    // and the group rows. For example, 0 on the user and 1 on a group gives 1, and
                    // a true flag beats false.
                    var valor = lista.OrderByDescending(x => prop.GetValue(x)).Select(x => prop.GetValue(x)).FirstOrDefault();
                    prop.SetValue(permissao, valor);
                }
                catch (Exception exception)
                {
                    //NÃO CONSIDERA O ERRO, POIS O PROP NÃO FOI MAPEADO
                }
            }

            //RETORNA OS DADOS
            return permissao;
        }

        /// <summary>
        /// Retorna o valor da permissão para o campo solicitado
        /// </summary>
        /// <param name="codUsuario"></param>
        /// <param name="campo">Nome do campo será utilizado para retornar o valor</param>
        public object CarregaPermissaoCampo(string campo, string tipoCampo = "", int CodUsuarios = 0)
        {
            // Zero stands for the logged-in user.
            if (CodUsuarios == 0) CodUsuarios = _db.SessionUser.Cod;

            TAB_UsuariosPermissoes permissao = CarregaPermissao(CodUsuarios);

            if (permissao == null)
            {
                return tipoCampo == "N" ? (object)0 : tipoCampo == "C" ? "" : null;
            }

            // The field name is matched case-insensitively against the public properties.
            var propriedadeClasse = typeof(TAB_UsuariosPermissoes).GetProperty(campo, System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.IgnoreCase);

            if (propriedadeClasse == null)
            {
                //SOMENTE DEVELOPMENT
                if (_db.SessionUser.CodigoCliente == (int)EnumCodigoClienteFixo.EmpresaJalvoTro) throw new RegraDeNegocioException("Campo [" + campo + "] não mapeado");

                try
                {
                    //MENOR CRONOGRAMA POSSIVEL PARA INCERIR O CAMPO
                    DestinatarioEmail[] listaEmail = {
                                                        new DestinatarioEmail("suporte1@empresa.example"),
                                                        new DestinatarioEmail("suporte2@empresa.example"),
                                                        new DestinatarioEmail("dev@empresa.example")
                                                      };

                    var msgBody = new System.Text.StringBuilder();

                    msgBody.AppendLine("Erro ao realizar consulta nas permissões de usuário");
                    msgBody.AppendLine("Versão do cliente: [" + _db.ConfGeral.VersaoAtual + "]");
                    msgBody.AppendLine("Campo que causou o erro: [" + campo + "] ");

                    var email = new Email.Email(_db);
                    email.EnviarEmailErro("Erro no mapeamento", listaEmail, msgBody.ToString());
                    // An unknown field counts as no permission: false is returned whether or not
                    // the email goes out.
                    return false;
                }
                catch (Exception e)
                {

                    return false;
                }

            }

            var valor = propriedadeClasse.GetValue(permissao);

            //VERIFICA CASO SEJA 2 VEZES CASO SEJA O TIPO CAMPO QUE ESTA SENDO ACESSADO NÃO ESTEJA INFORMADO
            switch (tipoCampo)
            {
                case "N":
                    //NUMERICO - RETORNA SE FOR MAIOR QUE ZERO
                    var numeric = Evvavex.Util.ConversorHelper.Decimal(valor);
                    if (numeric > 0) return numeric;
                    break;
                case "C":
                    //CARACTERE - RETORNA QUALQUER ESPAÇO PREENCHIDO
                    var caracter = Evvavex.Util.ConversorHelper.String(valor);
                    if (!String.IsNullOrWhiteSpace(caracter)) return caracter;
                    break;
                case "B":
                    //BOLEANO - RETORNA SE VERDADEIRO
                    var boleano = Evvavex.Util.ConversorHelper.Bool(valor);
                    if (boleano) return boleano;
                    break;
                default:
                    //SEM TIPO DEFINIDO - PEGA O QUE TIVER PREENCHIDO
                    var sem = Evvavex.Util.ConversorHelper.String(valor);
                    if (!String.IsNullOrWhiteSpace(sem))
                    {
                        // With no type given, a value is returned only if it reads as a number
                        // above zero or as true. "0" or "False" fall through and give null.
                        if (Evvavex.Util.ConversorHelper.Decimal(sem) > 0 || Evvavex.Util.ConversorHelper.Bool(sem)) return sem;
                    }
                    break;
            }

            //RETORNA VAZIO OU 0
            switch (tipoCampo)
            {
                case "N":
                    return 0m;
                case "C":
                    return "";
                case "B":
                    return false;
            }

            return null;
        }

        /// <summary>
        /// Codes of the companies the user may work in: those linked to the user or to one of the
        /// user's groups. Zero stands for the logged-in user.
        /// </summary>
        public IQueryable<int> QueryEmpresas(int codUsuario = 0)
        {
            if (codUsuario == 0)
                codUsuario = _db.SessionUser.Cod;

            return (from ue in _db.TAB_UsuariosEmpresas
                    where ue.CodUsuarios == codUsuario
                       || _db.TAB_UsuariosGruposUsuarios.Any(ug => ug.CodUsuarios == codUsuario && ug.CodUsuariosGrupos == ue.CodUsuariosGrupos)
                    select ue.CodEmpresas).Distinct();
        }

        /// <summary>
        /// Names of the companies QueryEmpresas gives.
        /// </summary>
        public IQueryable<string> QueryEmpresasDescricao(int codUsuario = 0)
        {
            var queryEmpresas = QueryEmpresas(codUsuario);
            return from e in _db.TAB_Empresas
                   where queryEmpresas.Contains(e.Cod)
                   select e.Descricao;
        }

        /// <summary>
        /// The codes QueryEmpresas gives, loaded.
        /// </summary>
        public System.Collections.Generic.List<int> Empresas(int codUsuario = 0)
        {
            return QueryEmpresas(codUsuario).ToList();
        }

        /// <summary>
        /// The names QueryEmpresasDescricao gives, loaded.
        /// </summary>
        public System.Collections.Generic.List<string> EmpresasDescricao(int codUsuario = 0)
        {
            return QueryEmpresasDescricao(codUsuario).ToList();
        }

        #endregion
    }
}
