using System;
using System.Diagnostics;
using System.Runtime.Serialization;

namespace Jalritor.Boleto.NossoNumeroDraviren {
   [Serializable]
   [DebuggerStepThrough]
   [System.CodeDom.Compiler.GeneratedCode("System.Runtime.Serialization", "4.0.0.0")]
   [CollectionDataContract(Name="Messages", Namespace="GeneXus", ItemName="Message")]
   public class Messages : System.Collections.Generic.List<GeneXusCommonMessagesMessage>
   {
      public Messages( ) : base()
      {
      }
   }
}
