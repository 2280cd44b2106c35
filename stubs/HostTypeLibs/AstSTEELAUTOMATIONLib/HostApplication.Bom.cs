// Stand-in for the host's AstSTEELAUTOMATIONLib type library: the application interface through
// which a bill-of-materials program hands the host the update request of a derived document it
// saved, and the update-request interface the host reads it as. HostApplicationClass is what the
// Running Object Table stand-in (DotNetRoots.Ole32) binds a host entry to: it writes the request
// into a file for the host program.
using System.IO;

namespace AstSTEELAUTOMATIONLib
{
    public partial interface IUpdReqDerivedObject : DSCROOTSCOMLib.IUpdReqDerivedObject
    {
    }

    public partial interface IAdvanceSteelApplication
    {
        void CreateUpdForExternalBom(string fullModelName, string relativeDocName, string templateRunName,
                                     int templateKey, int templateLocation, IUpdReqDerivedObject updReqDerivedObject);
    }

    public partial class HostApplicationClass : IAdvanceSteelApplication
    {
        private readonly string m_updateFile;

        public HostApplicationClass(string updateFile)
        {
            m_updateFile = updateFile;
        }

        /// <summary>
        /// One line per value: model, document, template name, key and location, then the used
        /// objects (count; id, token count, tokens, geometry flag each) and the selection (count, ids).
        /// </summary>
        public void CreateUpdForExternalBom(string fullModelName, string relativeDocName, string templateRunName,
                                            int templateKey, int templateLocation, IUpdReqDerivedObject updReqDerivedObject)
        {
            using (StreamWriter w = new StreamWriter(m_updateFile, false))
            {
                w.WriteLine(fullModelName);
                w.WriteLine(relativeDocName);
                w.WriteLine(templateRunName);
                w.WriteLine(templateKey);
                w.WriteLine(templateLocation);
                w.WriteLine(updReqDerivedObject.UsedObjLength);
                for (int i = 0; i < updReqDerivedObject.UsedObjLength; i++)
                {
                    DSCROOTSCOMLib.UpdReqUsedObj usedObj = updReqDerivedObject.get_UsedObj(i);
                    w.WriteLine(usedObj.ObjectId);
                    w.WriteLine(usedObj.TokensLength);
                    for (int j = 0; j < usedObj.TokensLength; j++)
                        w.WriteLine(usedObj.get_token(j));
                    w.WriteLine(usedObj.HasGeometryTokens);
                }
                w.WriteLine(updReqDerivedObject.SelectionLength);
                for (int i = 0; i < updReqDerivedObject.SelectionLength; i++)
                    w.WriteLine(updReqDerivedObject.get_SelectionObj(i));
            }
        }
    }
}
