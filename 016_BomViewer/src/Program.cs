/*
 * Command-line entry point that builds, designs, exports or previews a BOM report for a model
 * handle through TorviTo.AsAccess, and passes the resulting update request back to the parent
 * application. Main first extends the process Path and installs the add-in locator. It then parses
 * positional arguments and dispatches on the command in args[0]. For report-producing commands it
 * sends the update object either over a named pipe keyed on this process's id or through the
 * Running Object Table entry for the parent process id. Handled commands end by deleting the data
 * source file; anything else falls through to PreviewRdf.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Diagnostics;
using Microsoft.Win32;
using DotNetRoots;
using DotNetHelper;
using System.Threading;
using System.IO;

namespace BomViewer
{
    class Program
    {
        /// <summary>
        /// Set from args[7] in Main. It stays 0 when that argument is absent, which makes the
        /// Running Object Table lookup search for the prefix followed by 0.
        /// </summary>
        static int m_parentProcessId = 0;

        /// <summary>
        /// Preview modes passed by reference to CreateBomAs and DesignBomAs. The called method can
        /// change the value, which the /p branch inspects afterwards.
        /// </summary>
        private const int DRAW_TO_WMF = 1;
        private const int CREATE_EXTERNAL_BOM = 2;
        private const int EXPORT_TO_EXCEL = 3;
        private const int EXPORT_TO_HTML = 4;
        private const int EXPORT_TO_TXT = 6;
        private const int SHOW_THE_BOM = 1001;

        static void PrepareEnvironment()
        {
            /* Getting Env Variables */
            System.Collections.IDictionary envVars = System.Environment.GetEnvironmentVariables(EnvironmentVariableTarget.Process);

            /* Updating the path with the AddPath */
            string binariesPath = AstRegistry.getAdvanceSteelAddPath();
            // Each semicolon-separated entry of the registry add path is appended only if it is
            // not already a case-insensitive substring of Path. An empty entry is always found at
            // index 0 and so is never appended. The change applies to this process only, and
            // nothing happens if the process has no Path entry.
            if (envVars.Contains("Path"))
            {
                string env_path = (string)envVars["Path"];
                string[] limiters = { ";" };
                string[] binary_paths = binariesPath.Split(limiters, StringSplitOptions.None);
                bool path_modified = false;

                foreach (string bin_path in binary_paths)
                {
                    if (-1 == env_path.IndexOf(bin_path, StringComparison.InvariantCultureIgnoreCase))
                    {
                        env_path += ";" + bin_path;
                        path_modified = true;
                    }
                }

                if (path_modified)
                {
                    System.Environment.SetEnvironmentVariable("Path", env_path, EnvironmentVariableTarget.Process);
                }
            }
        }

        static int getParentProcessID()
        {
            return m_parentProcessId;
        }

        /// <summary>
        /// Returns the part of fullDocName after fullModelName and one separator, or an empty
        /// string when fullDocName does not contain the model name minus its last character and
        /// extension. For D:\m.dwg\7F, GetExtension is empty, so relIdx is 12 and the prefix tested
        /// is D:\m.dwg\7; D:\m.dwg\7F\rep.rtf then yields rep.rtf.
        /// </summary>
        static String getRelativePathForDerivedDoc(String fullModelName, String fullDocName)
        {
            String fullModelExt = Path.GetExtension(fullModelName);
            int relIdx = fullModelName.Length - fullModelExt.Length + 1;
            String fullModelNameNoExt = fullModelName.Substring(0, fullModelName.Length - fullModelExt.Length - 1);
            bool pathsAreRelative = fullDocName.Contains(fullModelNameNoExt);
            String relativePath = "";
            if (pathsAreRelative)
            {
                /* Keeping the relative path only */
                relativePath = fullDocName.Remove(0, relIdx);
            }
            return relativePath;
        }
        /// <summary>
        /// Releases one count on the semaphore named after this process's id, then closes it; a
        /// missing semaphore or denied access is ignored.
        /// </summary>
        static void releaseBomDesignerSemaphore()
        {
            Semaphore sem = null;
            try
            {
                String nameSemaphore = "BOMDESIGNERSEMAPHORE_" + Process.GetCurrentProcess().Id.ToString();
                sem = Semaphore.OpenExisting(nameSemaphore);
                if (sem != null)
                {
                    sem.Release(1);
                    sem.Close();
                }
            }
            catch (WaitHandleCannotBeOpenedException)
            {
                //no semaphore in effect
            }
            catch (UnauthorizedAccessException)
            {
                //only for sure
            }
        }

        [STAThread]
        static void Main(string[] args)
        {
            // levelDepth and includeFixings keep -1 only when their arguments are not supplied.
            int levelDepth = -1;
            int includeFixings = -1;
            int displayUnits=0;
            string dataExportPath = "";
            string previewString = "";
            string templateRunName = "";
            bool handled = false;
            m_parentProcessId = 0;

            PrepareEnvironment();

            /* Updating the locator */
            AstAddinsLocator10 locator = new AstAddinsLocator10();
            locator.InstallLocator(@"SOFTWARE\Welvidex\AdvanceSteel\2010");

            bool isAutomaticTests = false;
            // /AutomaticTests is recognized only as the last argument, case-insensitively, and
            // still counts toward the positional argument count.
            if (args.Length >= 1)
            {
                string parameter = args[args.Length - 1];
                if (String.Compare("/AutomaticTests", parameter, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    isAutomaticTests = true;
                }
            }

            TorviTo.AsAccess bom = new TorviTo.AsAccess(BomViewer.Properties.Settings.Default.DataDynamicsARLic, isAutomaticTests);

            // Positional layout: command, model path and handle, then optional depth, display
            // units, fixings, export path, parent process id, args[8], template run name and
            // args[10]. Each optional argument is read only when all the ones before it exist, and
            // depth and display units need at least five arguments.
            if( args.Length >= 3)
            {
                string command = args[0];
                string fullModelPath = args[1];
                string handle = args[2];
                previewString = fullModelPath;
                if (args.Length > 4)
                {
                    // A non-numeric depth is set back to -1, whereas display units, fixings and
                    // the parent id become 0 because TryParse writes 0 on failure. Display units
                    // outside 0 to 2 are also forced to 0.
                    if (!int.TryParse(args[3], out levelDepth))
                    {
                        levelDepth = -1;
                    }
                    int.TryParse(args[4], out displayUnits);
                    if (displayUnits < 0 || displayUnits > 2)
                    {
                        displayUnits = 0;
                    }
                    if (args.Length > 5)
                    {
                        int.TryParse(args[5], out includeFixings);
                        if (args.Length > 6)
                        {
                            dataExportPath = args[6];
                            if (args.Length > 7)
                            {
                                int.TryParse(args[7], out m_parentProcessId);
                                if (args.Length > 8)
                                {
                                    String localisedBildMat = args[8];
                                    if (args.Length > 9)
                                    {
                                        templateRunName = args[9];
                                        if (args.Length > 10)
                                        {
                                            String mpath = args[10];

                                        }
                                    }
                                }
                            }

                        }

                    }


                }

                // Model path and handle joined with a backslash. Used as the full model name in
                // Running Object Table updates and as the base for the relative document path.
                String modelFullName = fullModelPath + "\\" + handle;

                // A single dash on the command line stands for an empty export path.
                if (dataExportPath == "-")
                {
                    /* Empty Path */
                    dataExportPath = "";
                }

                if (String.Compare("/wmf", command, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    // The pipe name ends with this process's own id, so it differs for each
                    // running instance.
                    String pipeName = "\\\\.\\pipe\\BOMUPDCREATIONPIPE_" + Process.GetCurrentProcess().Id.ToString();

                    IAstBomKernelIPCConnection pipeConnection = new AstBomKernelPipeConnection(pipeName);
                    // Connect is called before the report is built. The update is sent only if the
                    // connection reports open afterwards, and unlike /p no saved-path check is
                    // made.
                    pipeConnection.Connect();
                    int previewMode = DRAW_TO_WMF;
                    bom.CreateBomAs(includeFixings, levelDepth, (TorviTo.eReportLocation)displayUnits, fullModelPath, handle, ref previewMode, dataExportPath, 0L, 0L);
                    if (pipeConnection.isConnected())
                    {
                        DSCROOTSCOMLib.UpdReqDerivedObject UpdDerivedObject = bom.UpdDerivedObject();
                        pipeConnection.Send(ref UpdDerivedObject);
                        pipeConnection.Disconnect();
                    }
                    handled = true;
                }
                else if (String.Compare("/p", command, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    int previewMode = SHOW_THE_BOM;
                    IAstBomKernelIPCConnection pipeConnection = null;
                    // A non-empty export path switches to CREATE_EXTERNAL_BOM and opens the pipe
                    // before building. An empty one keeps SHOW_THE_BOM and leaves pipeConnection
                    // null.
                    if (false == String.IsNullOrEmpty(dataExportPath))
                    {
                        /* then create the external BOM and send the upd to Advance Steel */
                        previewMode = CREATE_EXTERNAL_BOM;
                        String pipeName = "\\\\.\\pipe\\BOMUPDCREATIONPIPE_" + Process.GetCurrentProcess().Id.ToString();

                        pipeConnection = new AstBomKernelPipeConnection(pipeName);
                        pipeConnection.Connect();
                    }
                    bom.CreateBomAs(includeFixings, levelDepth, (TorviTo.eReportLocation)displayUnits, fullModelPath, handle, ref previewMode, dataExportPath, 0L, 0L);
                    String savedFilePath = bom.SavedFilePath;

                    // Nothing is sent unless the report was saved to a non-empty path.
                    if (null != savedFilePath && "" != savedFilePath)
                    {
                        DSCROOTSCOMLib.UpdReqDerivedObject UpdDerivedObject = bom.UpdDerivedObject();

                        // previewMode is read again after CreateBomAs. If it no longer equals
                        // CREATE_EXTERNAL_BOM, or no pipe was opened, the update goes through the
                        // Running Object Table connection to the parent process instead, with
                        // model name, relative document name and template run name filled in
                        // first.
                        if (previewMode == CREATE_EXTERNAL_BOM && null != pipeConnection)
                        {
                            if (pipeConnection.isConnected())
                            {
                                pipeConnection.Send(ref UpdDerivedObject);
                                pipeConnection.Disconnect();
                            }
                        }
                        else
                        {

                            pipeConnection = new AstBomKernelROTConnection(m_parentProcessId);
                            pipeConnection.Connect();
                            if (pipeConnection.isConnected())
                            {
                                UpdDerivedObject.FullModelName = modelFullName;
                                UpdDerivedObject.RelativeDocName = getRelativePathForDerivedDoc(modelFullName, savedFilePath);
                                UpdDerivedObject.TemplateRunName = templateRunName;
                                pipeConnection.Send(ref UpdDerivedObject);
                                pipeConnection.Disconnect();
                            }
                        }
                    }
                    handled = true;
                }
                else if (String.Compare("/d", command, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    int designResult = 0;

                    // Repeats the design step while DesignBomAs returns 1. Each pass that saves a
                    // document sends its own update, taking the template run name from the bom
                    // rather than from the command line.
                    do
                    {
                        /* Design BOM */
                        int previewMode = SHOW_THE_BOM;
                        designResult = bom.DesignBomAs(levelDepth, (TorviTo.eReportLocation)displayUnits, includeFixings, fullModelPath, handle, ref previewMode);

                        /* Retrieving the Derived Document address */
                        String savedFilePath = bom.SavedFilePath;
                        if (null != savedFilePath && "" != savedFilePath)
                        {
                            /* Retrieving the TemplateRunName */
                            templateRunName = bom.TemplateRunName;

                            DSCROOTSCOMLib.UpdReqDerivedObject UpdDerivedObject = bom.UpdDerivedObject();

                            IAstBomKernelIPCConnection pipeConnection = new AstBomKernelROTConnection(m_parentProcessId);
                            pipeConnection.Connect();
                            if (pipeConnection.isConnected())
                            {
                                UpdDerivedObject.FullModelName = modelFullName;
                                UpdDerivedObject.RelativeDocName = getRelativePathForDerivedDoc(modelFullName, savedFilePath);
                                UpdDerivedObject.TemplateRunName = templateRunName;
                                pipeConnection.Send(ref UpdDerivedObject);
                                pipeConnection.Disconnect();
                            }

                        }
                    } while (1 == designResult);

                    handled = true;
                }
                else if (String.Compare("/excel", command, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    // The Excel export uses dataExportPath, while the HTML and text exports below
                    // pass an empty path; none of these three sends an update.
                    int previewMode = EXPORT_TO_EXCEL;
                    bom.CreateBomAs(includeFixings, levelDepth, (TorviTo.eReportLocation)displayUnits, fullModelPath, handle, ref previewMode, dataExportPath, 0L, 0L);
                    handled = true;
                }
                else if (String.Compare("/html", command, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    int previewMode = EXPORT_TO_HTML;
                    bom.CreateBomAs(includeFixings, levelDepth, (TorviTo.eReportLocation)displayUnits, fullModelPath, handle, ref previewMode, "", 0L, 0L);
                    handled = true;
                }
                else if (String.Compare("/txt", command, StringComparison.InvariantCultureIgnoreCase) == 0)
                {
                    int previewMode = EXPORT_TO_TXT;
                    bom.CreateBomAs(includeFixings, levelDepth, (TorviTo.eReportLocation)displayUnits, fullModelPath, handle, ref previewMode, "", 0L, 0L);
                    handled = true;
                }
            }

            // Every recognized command ends here after deleting the data source file. PreviewRdf
            // is reached only with fewer than three arguments or an unknown command.
            if (handled)
            {
                bom.DeleteDataSourceFile();
                return;
            }

            // With exactly one argument, that argument is previewed as given; with three or more,
            // the model path set above is used; otherwise the preview string is empty.
            if (args.Length == 1)
            {
                previewString = args[0];
            }

            bom.PreviewRdf(previewString);
        }
    }
}
