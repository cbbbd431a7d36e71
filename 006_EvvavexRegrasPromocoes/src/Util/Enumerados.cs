namespace Evvavex.RegrasPromocoes.Util
{
    public class Enumerados
    {
        /// <summary>
        /// Parâmetro que determinará se é para considerar a quantidade de itens na promoção(Caso o cliente tenha uma promoção de 10 itens por exemplo) 
        /// </summary>
        public enum ValidarQuantidadeItens
        {
            NaoValidar,                         //Não valida as promoções que o cliente já usou
            Validar,                            //Irá validar e restringir a uma promoção de itens 
            NaoValidarQuantidadeItensPromocao,  //Irá validar, caso o cliente tenha uma promoção porém ele ainda esteja dentro do prazo para comprar mais itens na venda com o desconto da regra será usada
            ValidarSomentePrazoMaximo,          //Irá validar somente se a data ainda esta dentro do prazo máximo para comprar mais itens com o desconto da regra
            Sim = Validar,                      //Nome usado pelo PDV ao finalizar a venda
            Nao = NaoValidarQuantidadeItensPromocao,          //Usuário confirmou a venda sem a quantidade da promoção
            NaoVerificar = NaoValidarQuantidadeItensPromocao, //Regra de faturamento já validou a venda
            SomaItensPreencher = NaoValidarQuantidadeItensPromocao //Itens sendo lançados: a quantidade é validada ao finalizar
        }
        
        //Parâmetro para utilização do DateDiff
        public enum DateInterval
        {
            Day,
            DayOfYear,
            Hour,
            Minute,
            Month,
            Quarter,
            Second,
            Weekday,
            WeekOfYear,
            Year
        }
    }
}
