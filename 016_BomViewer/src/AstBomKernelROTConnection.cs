/*
 * Connects to a running automation application by searching the COM Running Object Table for an
 * entry whose display name is a fixed prefix followed by a kernel process id.
 * AstKernelROTConnection holds the application object it finds and reports the connection as open
 * while that object is non-null. AstBomKernelROTConnection adds Send, which hands the update
 * object's model, document and template data to that application.
 */
using System;
using System.Runtime.InteropServices.ComTypes;
using DotNetRoots;

namespace BomViewer
{
    class AstKernelROTConnection : IAstKenelIPCConnection
    {
        protected AstSTEELAUTOMATIONLib.IAdvanceSteelApplication m_asApp;
        /// <summary>
        /// Appended to the fixed prefix to form the display name searched for; Disconnect sets it
        /// to 0.
        /// </summary>
        protected int m_kernelProcessId;

        public AstKernelROTConnection(int kernelProcessId)
        {
            m_asApp = null;
            m_kernelProcessId = kernelProcessId;
        }

        public bool Connect()
        {
            return getAdvanceSteelApplication();
        }

        public bool isConnected()
        {
            return (null != m_asApp);
        }

        public void Disconnect()
        {
            reset();
        }

        protected void reset()
        {
            m_asApp = null;
            m_kernelProcessId = 0;
        }

        protected bool getAdvanceSteelApplication()
        {
            bool retVal = false;
            m_asApp = null;

            // For a process id of 4242, the name searched for is the prefix followed by 4242,
            // compared exactly and case-sensitively.
            string itemName = "**AdvanceSteel_IPC**";
            string itemName2 = itemName;
            itemName2 += m_kernelProcessId.ToString();

                IRunningObjectTable runningObjectTable;
                IEnumMoniker enumMoniker;
                IMoniker[] moniker = new IMoniker[1];
                runningObjectTable = Ole32.GetRunningObjectTable(0);
                runningObjectTable.EnumRunning(out enumMoniker);
                enumMoniker.Reset();

                IntPtr fetched = new IntPtr(0);
                // Next returns 0 while it has fetched a moniker. The first entry whose name
                // matches is bound and the loop stops; if the cast to the application interface
                // then fails, the method returns false without trying further entries.
                while (enumMoniker.Next(1, moniker, fetched) == 0)
                {
                    IBindCtx bindCtx = Ole32.CreateBindCtx(0);
                    String displayName;
                    moniker[0].GetDisplayName(bindCtx, null, out displayName);
                    if (displayName == itemName2)
                    {
                        object obj;
                        runningObjectTable.GetObject(moniker[0], out obj);
                        m_asApp = obj as AstSTEELAUTOMATIONLib.IAdvanceSteelApplication;
                        retVal = (null != m_asApp);
                        break;
                    }
                }

            return retVal;
        }
    }

    class AstBomKernelROTConnection : AstKernelROTConnection, IAstBomKernelIPCConnection
    {
        public AstBomKernelROTConnection(int kernelProcessId) : base(kernelProcessId)
        {
           
        }

        /// <summary>
        /// Does nothing unless Connect found the application. The update object itself is passed as
        /// well, cast to the automation library's interface, alongside the fields read from it.
        /// </summary>
        public void Send(ref DSCROOTSCOMLib.UpdReqDerivedObject updDerivedObject)
        {
            if (isConnected())
            {
                string fullModelName = updDerivedObject.FullModelName;
                string derivedDocName = updDerivedObject.RelativeDocName;
                string execTName = updDerivedObject.TemplateRunName;
                int execTKey = updDerivedObject.TemplateKey;
                int execTLocation = updDerivedObject.TemplateLocation;
                m_asApp.CreateUpdForExternalBom(fullModelName, derivedDocName, execTName, execTKey, execTLocation, (AstSTEELAUTOMATIONLib.IUpdReqDerivedObject)updDerivedObject);
            }
        }
    }
}
