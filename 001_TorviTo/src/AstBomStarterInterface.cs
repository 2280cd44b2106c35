/*
 * Declares the inputs a caller sets before Execute: extract key, template key and location, model
 * path and name, communication code and detail path.
 */
using DSCROOTSCOMLib;

namespace TorviTo
{
    public interface AstBomStarterInterface
    {
        int ModelExtractKey { get; set; }
        int TemplateKey { get; set; }
        int TemplateLocation { get; set; }
        string ModelPath { get; set; }
        string ModelName { get; set; }
        int CommunicationCode { get; set; }
        string DetailFullPathName { get; set; }
        UpdReqDerivedObject UpdDerivedObject { get; }
        void Execute();
    }
}
