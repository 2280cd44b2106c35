/*
 * Sends a BOM update request over a named pipe as a flat sequence of counts, strings and integers.
 * Send first checks the inherited connection state. getUsedObjsAndTokens then copies the COM
 * update object's used objects, their tokens, geometry flags and selection handles into plain
 * arrays. writeUsedObjsAndTokensToPipe serializes those arrays through the inherited m_pipe and
 * flushes it. The connection must already be open through the inherited Connect; if it is not,
 * Send writes nothing.
 */
using System;
using System.Runtime.InteropServices.ComTypes;
using DotNetRoots;

namespace BomViewer
{
    /// <summary>
    /// Adds a Send that takes the update object by reference to the inherited connection contract,
    /// so Main can drive the pipe and Running Object Table connections through one interface type.
    /// </summary>
    interface IAstBomKernelIPCConnection : DotNetRoots.IAstKenelIPCConnection
    {
        void Send(ref DSCROOTSCOMLib.UpdReqDerivedObject updDerivedObject);
    };

    class AstBomKernelPipeConnection : AstKernelPipeConnection, IAstBomKernelIPCConnection
    {
        public AstBomKernelPipeConnection(string pipeName) : base(pipeName)
        {
        }

        /// <summary>
        /// Declared with new, so it hides the base member of the same name: a call through a
        /// base-class reference binds to the base member, while a call through
        /// IAstBomKernelIPCConnection reaches this one.
        /// </summary>
        public new void Send(ref DSCROOTSCOMLib.UpdReqDerivedObject updDerivedObject)
        {
            if (isConnected())
            {
                String[] usedObjects;
                String[][] tokens;
                int[] geometryTokensUsed;
                String[] selectionHandles;
                AstBomKernelPipeConnection.getUsedObjsAndTokens(ref updDerivedObject, out usedObjects, out tokens, out geometryTokensUsed, out selectionHandles);
                writeUsedObjsAndTokensToPipe(ref usedObjects, ref tokens, ref geometryTokensUsed, ref selectionHandles);
            }
        }
  
        public static void getUsedObjsAndTokens(ref DSCROOTSCOMLib.UpdReqDerivedObject updDerivedObject, 
                                                out String[] usedObjects, 
                                                out String[][] tokens, 
                                                out int[] geometryTokensUsed, 
                                                out String[] selectionHandles)
        {
            // The three per-object arrays share length n and index i. An entry for which
            // get_UsedObj returns null keeps null in usedObjects and tokens and 0 in
            // geometryTokensUsed.
            int n = updDerivedObject.UsedObjLength;
            usedObjects = new String[n];
            tokens = new String[n][];
            geometryTokensUsed = new int[n];
            for (int i = 0; i < n; i++)
            {
                DSCROOTSCOMLib.UpdReqUsedObj usedObj = updDerivedObject.get_UsedObj(i);
                if (usedObj != null)
                {
                    String objId = usedObj.ObjectId;
                    int j;
                    int tokensLength = 0;
                    tokensLength = usedObj.TokensLength;
                    String[] tokenArray = new String[tokensLength];
                    for (j = 0; j < tokensLength; j++)
                    {
                        String token = usedObj.get_token(j);
                        tokenArray[j] = token;         
                    }
                    tokens[i] = tokenArray;              
                    usedObjects[i] = objId;
                    geometryTokensUsed[i] = usedObj.HasGeometryTokens;
                }
            }

            // Selection handles are copied as returned, so a null handle stays null here and is
            // passed unchanged to the writer.
            n = updDerivedObject.SelectionLength;
            selectionHandles = new String[n];
            for (int i = 0; i < n; i++)
            {
                selectionHandles[i] = updDerivedObject.get_SelectionObj(i);
            }
        }

        protected void writeUsedObjsAndTokensToPipe(ref String[] usedObjects, ref String[][] tokens, ref int[] geometryTokensUsed, ref String[] selectionHandles)
        {
            // Layout written: the object count, then for each object its id, token count, each
            // token and geometry flag, then the selection count and handles. For two objects
            // holding 1 and 0 tokens, that is 2, id, 1, token, flag, id, 0, flag, followed by the
            // selections.
            int n = usedObjects.Length;
            bool res = m_pipe.Write(n);
            if (res)
            {
                for (int i = 0; i < n; i++)
                {
                    // A null id or a null token array is written as an empty string and a zero
                    // count, so slots left empty by getUsedObjsAndTokens still keep the layout
                    // aligned.
                    String objId = usedObjects[i] ?? String.Empty;
                    res = m_pipe.Write(objId);
                    int j;
                    int tokensLength = 0;
                    tokensLength = tokens[i] != null ? tokens[i].Length : 0;
                    res = m_pipe.Write(tokensLength);
                    for (j = 0; j < tokensLength; j++)
                    {
                        String token = tokens[i][j];
                        res = m_pipe.Write(token);
                    }
                    res = m_pipe.Write(geometryTokensUsed[i]);
                }
                // res holds only the result of the latest write, here the last geometry flag, so
                // the selection block depends on that write and on the initial count.
                if (res)
                {
                    n = selectionHandles.Length;
                    res = m_pipe.Write(n);
                    if(res)
                    {
                        for (int i = 0; i < n; i++)
                        {
                            String handle = selectionHandles[i];
                            res = m_pipe.Write(handle);
                        }
                    }
                }
            }
            // Runs on every path, including when the first count write failed.
            m_pipe.FlushBuffers();
        }
    }
}
