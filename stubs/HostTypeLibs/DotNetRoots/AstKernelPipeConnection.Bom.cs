// Stand-in for the host's DotNetRoots library: the connection over which a child program (the
// bill-of-materials viewer) hands its results back to the host. A Windows named pipe
// "\\.\pipe\NAME" becomes the file NAME in the temporary folder, one written value a line, which the
// host program reads once the child has ended.
using System;
using System.IO;

namespace DotNetRoots
{
    public partial interface IAstKenelIPCConnection
    {
        bool Connect();
        bool isConnected();
        void Disconnect();
    }

    /// <summary>The writing end of the connection: values go out in the order written.</summary>
    public partial class AstKernelPipe
    {
        private readonly StreamWriter m_writer;

        public AstKernelPipe(string path)
        {
            m_writer = new StreamWriter(path, false, new System.Text.UTF8Encoding(false));
        }

        public bool Write(int value)
        {
            m_writer.WriteLine(value);
            return true;
        }

        public bool Write(string value)
        {
            m_writer.WriteLine(value ?? "");
            return true;
        }

        public void FlushBuffers()
        {
            m_writer.Flush();
        }

        public void Close()
        {
            m_writer.Close();
        }
    }

    public partial class AstKernelPipeConnection : IAstKenelIPCConnection
    {
        private readonly string m_pipeName;
        protected AstKernelPipe m_pipe;

        public AstKernelPipeConnection(string pipeName)
        {
            m_pipeName = pipeName;
        }

        /// <summary>The file standing for the pipe: its last path part in the temporary folder.</summary>
        public static string GetPipeFilePath(string pipeName)
        {
            return Path.Combine(Path.GetTempPath(), pipeName.Substring(pipeName.LastIndexOfAny(new[] { '\\', '/' }) + 1));
        }

        public bool Connect()
        {
            try
            {
                m_pipe = new AstKernelPipe(GetPipeFilePath(m_pipeName));
            }
            catch (IOException)
            {
                m_pipe = null;
            }
            catch (UnauthorizedAccessException)
            {
                m_pipe = null;
            }
            return isConnected();
        }

        public bool isConnected()
        {
            return m_pipe != null;
        }

        public void Disconnect()
        {
            if (m_pipe != null)
                m_pipe.Close();
            m_pipe = null;
        }
    }
}
